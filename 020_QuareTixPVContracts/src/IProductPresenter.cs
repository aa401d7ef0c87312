using System;
using System.Collections.Generic;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B02 RID: 2818
    public interface IProductPresenter
    {
        // Token: 0x170011B6 RID: 4534
        // (get) Token: 0x06006E87 RID: 28295
        bool AddCompanyToSelectionListVisible { get; }

        // Token: 0x170011B7 RID: 4535
        // (get) Token: 0x06006E89 RID: 28297
        Dictionary<Guid, string> AllVisibleColumnsDict { get; }

        // Token: 0x170011B8 RID: 4536
        // (get) Token: 0x06006E8A RID: 28298
        bool CanAddCompanyToFavorites { get; }

        // Token: 0x170011B9 RID: 4537
        // (get) Token: 0x06006E8B RID: 28299
        bool CanAddCompanyToSelectionList { get; }

        // Token: 0x170011BA RID: 4538
        // (get) Token: 0x06006E8C RID: 28300
        bool CanAddProductToFavorites { get; }

        // Token: 0x170011BB RID: 4539
        // (get) Token: 0x06006E8D RID: 28301
        bool CanChangeProductSelection { get; }

        // Token: 0x170011BC RID: 4540
        // (get) Token: 0x06006E8E RID: 28302
        bool CanCopyProduct { get; }

        // Token: 0x170011BD RID: 4541
        // (get) Token: 0x06006E8F RID: 28303
        bool CanDeleteProduct { get; }

        // Token: 0x170011BE RID: 4542
        // (get) Token: 0x06006E90 RID: 28304
        bool CanEditProduct { get; }

        // Token: 0x170011BF RID: 4543
        // (get) Token: 0x06006E91 RID: 28305
        bool CanNewProduct { get; }

        // Token: 0x170011C0 RID: 4544
        // (get) Token: 0x06006E92 RID: 28306
        bool CanOk { get; }

        // Token: 0x170011C1 RID: 4545
        // (get) Token: 0x06006E93 RID: 28307
        bool CanRemoveCompanyFromFavorites { get; }

        // Token: 0x170011C2 RID: 4546
        // (get) Token: 0x06006E94 RID: 28308
        bool CanRemoveCompanyFromSelectionList { get; }

        // Token: 0x170011C3 RID: 4547
        // (get) Token: 0x06006E95 RID: 28309
        bool CanRemoveProductFromFavorites { get; }

        // Token: 0x170011C4 RID: 4548
        // (get) Token: 0x06006E96 RID: 28310
        bool CanSelectUserCreated { get; }

        // Token: 0x170011C5 RID: 4549
        // (get) Token: 0x06006E97 RID: 28311
        bool CanShowProductSelection { get; }

        // Token: 0x170011C6 RID: 4550
        // (get) Token: 0x06006E98 RID: 28312
        bool CanShowProductType { get; }

        // Token: 0x170011C7 RID: 4551
        // (get) Token: 0x06006E99 RID: 28313
        string CaptionText { get; }

        // Token: 0x170011C8 RID: 4552
        // (get) Token: 0x06006E9A RID: 28314
        // (set) Token: 0x06006E9B RID: 28315
        IProductView IProductView { get; set; }

        // Token: 0x170011C9 RID: 4553
        // (get) Token: 0x06006E9C RID: 28316
        // (set) Token: 0x06006E9D RID: 28317
        bool OnlyCecCertifiedProducts { get; set; }

        // Token: 0x170011CA RID: 4554
        // (get) Token: 0x06006E9E RID: 28318
        // (set) Token: 0x06006E9F RID: 28319
        bool OnlyUserDefinied { get; set; }

        // Token: 0x170011CB RID: 4555
        // (get) Token: 0x06006EA0 RID: 28320
        bool RemoveCompanyFromSelectionListVisible { get; }

        // Token: 0x170011CC RID: 4556
        // (get) Token: 0x06006EA1 RID: 28321
        // (set) Token: 0x06006EA2 RID: 28322
        Guid SelectedCompanyID { get; set; }

        // Token: 0x170011CD RID: 4557
        // (get) Token: 0x06006EA3 RID: 28323
        // (set) Token: 0x06006EA4 RID: 28324
        Guid SelectedProductID { get; set; }

        // Token: 0x170011CE RID: 4558
        // (get) Token: 0x06006EA5 RID: 28325
        // (set) Token: 0x06006EA6 RID: 28326
        bool ShowProductSelectionAsNode { get; set; }

        // Token: 0x170011CF RID: 4559
        // (get) Token: 0x06006EA7 RID: 28327
        Dictionary<Guid, string> VisibleColumnsDict { get; }

        // Token: 0x170011D0 RID: 4560
        // (get) Token: 0x06006EA8 RID: 28328
        // (set) Token: 0x06006EA9 RID: 28329
        bool WithNotAvailableProducts { get; set; }

        // Token: 0x06006EAA RID: 28330
        void AddCompanyToCategory();

        // Token: 0x06006EAB RID: 28331
        void AddCompanyToFavorites();

        // Token: 0x06006EAC RID: 28332
        void AddProductToFavorites();

        // Token: 0x06006EAD RID: 28333
        void AddSelectedProductToSelectionList();

        // Token: 0x06006EAE RID: 28334
        void CopyProduct();

        // Token: 0x06006EAF RID: 28335
        void DeleteProduct();

        // Token: 0x06006EB0 RID: 28336
        void FilterProduct(string productName);

        // Token: 0x06006EB1 RID: 28337
        TreeNodeAdapter GetTreeNodeAdpterFromCaption(string caption);

        // Token: 0x06006EB2 RID: 28338
        void Initialize();

        // Token: 0x06006EB3 RID: 28339
        void NewProduct();

        // Token: 0x06006EB4 RID: 28340
        void OnCancel();

        // Token: 0x06006EB5 RID: 28341
        void OnOk();

        // Token: 0x06006EB6 RID: 28342
        void RemoveCompanyFromCategory();

        // Token: 0x06006EB7 RID: 28343
        void RemoveCompanyFromFavorites();

        // Token: 0x06006EB8 RID: 28344
        void RemoveProductFromFavorites();

        // Token: 0x06006EB9 RID: 28345
        void RemoveSelectedProductFromSelectionList();

        // Token: 0x06006EBA RID: 28346
        void SaveVisibleColumns(List<string> columns);

        // Token: 0x06006EBB RID: 28347
        void ShowSelectedProduct();
    }
}
