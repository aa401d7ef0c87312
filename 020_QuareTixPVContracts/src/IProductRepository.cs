using System;
using System.Collections.Generic;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B03 RID: 2819
    public interface IProductRepository
    {
        // Token: 0x170011D1 RID: 4561
        // (get) Token: 0x06006EBC RID: 28348
        // (set) Token: 0x06006EBD RID: 28349
        Func<IProduct, bool> EnhancedConstraints { get; set; }

        // Token: 0x170011D2 RID: 4562
        // (get) Token: 0x06006EBE RID: 28350
        // (set) Token: 0x06006EBF RID: 28351
        Guid ProductTypeID { get; set; }

        // Token: 0x06006EC0 RID: 28352
        void AddCompanyToFavorites(Guid companyGuid);

        // Token: 0x06006EC1 RID: 28353
        void AddProductToFavorites(Guid companyGuid, Guid productGuid);

        // Token: 0x06006EC2 RID: 28354
        IProduct CopyProduct(IProduct source);

        // Token: 0x06006EC3 RID: 28355
        void DeleteEntityAndCommit(object entity);

        // Token: 0x06006EC4 RID: 28356
        List<ICellType> GetAllCellTypes();

        // Token: 0x06006EC5 RID: 28357
        List<IDBCompany> GetAllCompanies(bool onlyFavorites, bool onlyUserDefined);

        // Token: 0x06006EC6 RID: 28358
        List<IDBCompany> GetAllCompaniesForProductType(bool onlyFavorites, bool onlyUserDefined);

        // Token: 0x06006EC7 RID: 28359
        List<IDBCompany> GetAllCompaniesForProductType(bool onlyFavorites, bool onlyUserDefined, Guid[] certificates);

        // Token: 0x06006EC8 RID: 28360
        List<IDBCompany> GetAllCompaniesForProductType(bool onlyFavorites, bool onlyUserDefined, Guid[] certificates, int countryId);

        // Token: 0x06006EC9 RID: 28361
        List<IDBCompany> GetAllCompaniesInSystem(bool onlyFavorites, bool onlyUserDefined);

        // Token: 0x06006ECA RID: 28362
        List<ICountry> GetAllCountries();

        // Token: 0x06006ECB RID: 28363
        IDBCompany GetCompanyFromID(Guid companyID);

        // Token: 0x06006ECC RID: 28364
        IDBCompany GetCompanyFromProductID(Guid productID);

        // Token: 0x06006ECD RID: 28365
        List<IProduct> GetEntities();

        // Token: 0x06006ECE RID: 28366
        List<IProduct> GetEntities(bool onlyFavorites);

        // Token: 0x06006ECF RID: 28367
        List<IProduct> GetEntities(bool onlyFavorites, string productName);

        // Token: 0x06006ED0 RID: 28368
        List<IProduct> GetEntities(bool onlyFavorites, Guid compGuid);

        // Token: 0x06006ED1 RID: 28369
        List<IProduct> GetEntities(bool onlyFavorites, Guid compGuid, bool onlyUserDataSets);

        // Token: 0x06006ED2 RID: 28370
        List<IProduct> GetEntities(bool onlyFavorites, Guid compGuid, bool onlyUserDataSets, bool withNotAvailableProducts);

        // Token: 0x06006ED3 RID: 28371
        List<IProduct> GetEntities(bool onlyFavorites, Guid compGuid, bool onlyUserDataSets, bool withNotAvailableProducts, Guid[] certificates);

        // Token: 0x06006ED4 RID: 28372
        IProduct GetEntityFromID(Guid productID);

        // Token: 0x06006ED5 RID: 28373
        List<IProduct> GetEntityFromIDList(IEnumerable<Guid> productIDs);

        // Token: 0x06006ED6 RID: 28374
        List<ProductFieldInfo> GetFieldInfo();

        // Token: 0x06006ED7 RID: 28375
        bool IsCompanyInFavorites(Guid companyGuid);

        // Token: 0x06006ED8 RID: 28376
        bool IsProductInFavorites(Guid productGuid);

        // Token: 0x06006ED9 RID: 28377
        IProduct NewProduct(Guid companyGuid);

        // Token: 0x06006EDA RID: 28378
        void RemoveCompanyFromFavorites(Guid companyGuid);

        // Token: 0x06006EDB RID: 28379
        void RemoveProductFromFavorites(Guid companyGuid, Guid prodGuid);
    }
}
