using System.Collections.Generic;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B1E RID: 2846
    public interface IStatusReporter
    {
        // Token: 0x170011F3 RID: 4595
        // (get) Token: 0x06006F66 RID: 28518
        Dictionary<string, List<IRow>> StatusContent { get; }
    }
}
