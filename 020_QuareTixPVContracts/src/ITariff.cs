using System;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B1F RID: 2847
    public interface ITariff
    {
        // Token: 0x170011F4 RID: 4596
        // (get) Token: 0x06006F68 RID: 28520
        // (set) Token: 0x06006F69 RID: 28521
        Country Country { get; set; }

        // Token: 0x170011F5 RID: 4597
        // (get) Token: 0x06006F6A RID: 28522
        // (set) Token: 0x06006F6B RID: 28523
        Guid ID { get; set; }

        // Token: 0x170011F6 RID: 4598
        // (get) Token: 0x06006F6C RID: 28524
        // (set) Token: 0x06006F6D RID: 28525
        bool? IsAvailable { get; set; }

        // Token: 0x170011F7 RID: 4599
        // (get) Token: 0x06006F6E RID: 28526
        // (set) Token: 0x06006F6F RID: 28527
        bool? IsUserDefined { get; set; }

        // Token: 0x170011F8 RID: 4600
        // (get) Token: 0x06006F70 RID: 28528
        // (set) Token: 0x06006F71 RID: 28529
        State State { get; set; }
    }
}
