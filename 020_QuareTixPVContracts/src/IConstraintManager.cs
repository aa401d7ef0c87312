using System;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AB8 RID: 2744
    public interface IConstraintManager
    {
        // Token: 0x170010C7 RID: 4295
        // (get) Token: 0x06006BEA RID: 27626
        // (set) Token: 0x06006BE9 RID: 27625
        bool IsRegistered { get; set; }

        // Token: 0x06006BEC RID: 27628
        IConstraintManagerItem GetItem(Guid productTypeID);

        // Token: 0x06006BED RID: 27629
        bool IsProductTypeAllowed(Guid productTypeId);
    }
}
