using System;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B25 RID: 2853
    public interface IAlsavexDbEntry
    {
        // Token: 0x17001201 RID: 4609
        // (get) Token: 0x06006F85 RID: 28549
        DateTime CreatedAt { get; set; }

        // Token: 0x17001202 RID: 4610
        // (get) Token: 0x06006F87 RID: 28551
        Guid ID { get; set; }

        // Token: 0x17001203 RID: 4611
        // (get) Token: 0x06006F89 RID: 28553
        bool? IsAvailable { get; set; }

        // Token: 0x17001204 RID: 4612
        // (get) Token: 0x06006F8B RID: 28555
        bool? IsUserDefined { get; set; }

        // Token: 0x17001205 RID: 4613
        // (get) Token: 0x06006F8D RID: 28557
        string Name { get; set; }

        // Token: 0x17001206 RID: 4614
        // (get) Token: 0x06006F8F RID: 28559
        DateTime UpdatedAt { get; set; }
    }
}
