using System;
using System.Collections.Generic;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B21 RID: 2849
    public interface ITariffService
    {
        // Token: 0x170011FA RID: 4602
        // (get) Token: 0x06006F77 RID: 28535
        // (set) Token: 0x06006F78 RID: 28536
        bool IsDemandTarif { get; set; }

        // Token: 0x06006F79 RID: 28537
        Tariff GetTariffById(Guid id);

        // Token: 0x170011FB RID: 4603
        // (get) Token: 0x06006F7B RID: 28539
        // (set) Token: 0x06006F7C RID: 28540
        Dictionary<Guid, string> TranslatedCountries { get; set; }
    }
}
