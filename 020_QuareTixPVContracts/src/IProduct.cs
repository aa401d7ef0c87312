using System;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B00 RID: 2816
    public interface IProduct
    {
        // Token: 0x170011A6 RID: 4518
        // (get) Token: 0x06006E59 RID: 28249
        // (set) Token: 0x06006E58 RID: 28248
        Guid ID { get; set; }

        // Token: 0x170011A7 RID: 4519
        // (get) Token: 0x06006E5B RID: 28251
        // (set) Token: 0x06006E5A RID: 28250
        bool? IsAvailable { get; set; }

        // Token: 0x170011A8 RID: 4520
        // (get) Token: 0x06006E5D RID: 28253
        // (set) Token: 0x06006E5C RID: 28252
        bool? IsUserDefined { get; set; }

        // Token: 0x170011A9 RID: 4521
        // (get) Token: 0x06006E5F RID: 28255
        // (set) Token: 0x06006E5E RID: 28254
        string Name { get; set; }

        // Token: 0x170011AA RID: 4522
        // (get) Token: 0x06006E60 RID: 28256
        IDBCompany _Company { get; set; }

        /// <summary>
        /// Returns the underlying entity as a plain object, so callers must cast it to the concrete
        /// type; casting to the wrong type throws InvalidCastException at run time.
        /// </summary>
        object GetObject();
    }
}
