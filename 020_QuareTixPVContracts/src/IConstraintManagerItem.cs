using System;
using System.Collections.Generic;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AB9 RID: 2745
    public interface IConstraintManagerItem
    {
        // Token: 0x170010C8 RID: 4296
        // (get) Token: 0x06006BF0 RID: 27632
        List<Guid> AllowedCompanyList { get; }

        // Token: 0x170010C9 RID: 4297
        // (get) Token: 0x06006BF1 RID: 27633
        List<Guid> AllowedProductsList { get; }

        // Token: 0x170010CA RID: 4298
        // (get) Token: 0x06006BF2 RID: 27634
        List<string> DisabledGuiIDList { get; }

        // Token: 0x170010CB RID: 4299
        // (get) Token: 0x06006BF3 RID: 27635
        List<Guid> ForbiddenCompanyList { get; }

        // Token: 0x170010CC RID: 4300
        // (get) Token: 0x06006BF4 RID: 27636
        List<Guid> ForbiddenProductsList { get; }

        // Token: 0x170010CD RID: 4301
        // (get) Token: 0x06006BF8 RID: 27640
        // (set) Token: 0x06006BF7 RID: 27639
        Guid ProductType { get; set; }
    }
}
