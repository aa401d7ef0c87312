using System;
using System.Collections.Generic;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AF5 RID: 2805
    public interface IFavorites
    {
        // Token: 0x17001193 RID: 4499
        // (get) Token: 0x06006E15 RID: 28181
        // (set) Token: 0x06006E16 RID: 28182
        bool OnlyWithFavoritesInv { get; set; }

        // Token: 0x17001194 RID: 4500
        // (get) Token: 0x06006E17 RID: 28183
        // (set) Token: 0x06006E18 RID: 28184
        bool OnlyWithFavoritesPvModule { get; set; }

        // Token: 0x06006E19 RID: 28185
        void AddProduct(Guid companyGuid, Guid prodGuid);

        // Token: 0x06006E1A RID: 28186
        List<Guid> GetAllCompanies();

        // Token: 0x06006E1B RID: 28187
        List<Guid> GetAllProductsFromCompany(Guid companyGuid);

        // Token: 0x06006E1C RID: 28188
        List<Guid> GetAllProductsInFavorites();

        // Token: 0x06006E1D RID: 28189
        bool IsCompanyInFavorites(Guid companyGuid);

        // Token: 0x06006E1E RID: 28190
        bool IsProductInFavorites(Guid productGuid);

        // Token: 0x06006E1F RID: 28191
        void RemoveCompany(Guid companyGuid);

        // Token: 0x06006E20 RID: 28192
        void RemoveProduct(Guid companyGuid, Guid prodGuid);

        // Token: 0x06006E21 RID: 28193
        void RemoveProduct(Guid prodGuid);

        // Token: 0x06006E22 RID: 28194
        void AddTarif(Guid countryGuid, Guid tarifGuid);

        // Token: 0x06006E23 RID: 28195
        List<Guid> GetAllCountries();

        // Token: 0x06006E24 RID: 28196
        List<Guid> GetTarifsFromCountry(Guid countryGuid);

        // Token: 0x06006E25 RID: 28197
        List<Guid> GetAllTarifsInFavorites();

        // Token: 0x06006E26 RID: 28198
        bool IsCountryInFavorites(Guid countryGuid);

        // Token: 0x06006E27 RID: 28199
        bool IsTarifInFavorites(Guid tarifGuid);

        // Token: 0x06006E28 RID: 28200
        void RemoveCountry(Guid countryGuid);

        // Token: 0x06006E29 RID: 28201
        void RemoveTarif(Guid countryGuid, Guid tarifGuid);

        // Token: 0x06006E2A RID: 28202
        void RemoveTarif(Guid tarifGuid);

        // Token: 0x06006E2B RID: 28203
        void ClearAllFavorites();

        // Token: 0x06006E2C RID: 28204
        void WriteToConfigFile();
    }
}
