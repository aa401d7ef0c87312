using System;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000ACF RID: 2767
    public interface IDBCompany
    {
        // Token: 0x170010E5 RID: 4325
        // (get) Token: 0x06006C1E RID: 27678
        // (set) Token: 0x06006C1D RID: 27677
        Guid ID { get; set; }

        // Token: 0x170010E7 RID: 4327
        // (get) Token: 0x06006C20 RID: 27680
        // (set) Token: 0x06006C1F RID: 27679
        string Name { get; set; }

        // Token: 0x06006C21 RID: 27681
        object GetObject();
    }
}
