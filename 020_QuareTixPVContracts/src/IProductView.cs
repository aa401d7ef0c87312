using System;
using System.Data;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B04 RID: 2820
    public interface IProductView
    {
        // Token: 0x170011D3 RID: 4563
        // (set) Token: 0x06006EDD RID: 28381
        DataSet CompanyDataSet { set; }

        // Token: 0x170011D4 RID: 4564
        // (set) Token: 0x06006EDF RID: 28383
        bool CrcVisible { set; }

        // Token: 0x170011D5 RID: 4565
        // (set) Token: 0x06006EE1 RID: 28385
        bool DeleteBtnEnabled { set; }

        // Token: 0x170011D6 RID: 4566
        // (set) Token: 0x06006EE3 RID: 28387
        bool OKBtnEnabled { set; }

        // Token: 0x170011D7 RID: 4567
        // (get) Token: 0x06006EE8 RID: 28392
        // (set) Token: 0x06006EE7 RID: 28391
        AlsavexShowHelp OnShowHelp { get; set; }

        // Token: 0x170011D8 RID: 4568
        // (set) Token: 0x06006EE9 RID: 28393
        DataTable ProductTable { set; }

        // Token: 0x170011D9 RID: 4569
        // (set) Token: 0x06006EEB RID: 28395
        DataTable ProductTypeTable { set; }

        // Token: 0x170011DA RID: 4570
        // (set) Token: 0x06006EED RID: 28397
        DBProductViewModel TreeViewItemViewModel { set; }

        // Token: 0x170011DB RID: 4571
        // (set) Token: 0x06006EEF RID: 28399
        bool UserDefinedSelected { set; }

        // Token: 0x170011DC RID: 4572
        // (set) Token: 0x06006EF1 RID: 28401
        bool WithNotAvailableSelected { set; }

        // Token: 0x170011DD RID: 4573
        // (set) Token: 0x06006EF3 RID: 28403
        bool WithProductSelection { set; }

        // Token: 0x06006EF6 RID: 28406
        void FillTreeView();

        // Token: 0x06006EF7 RID: 28407
        void SelectCompany(Guid companyID);

        // Token: 0x06006EF8 RID: 28408
        void SelectProduct(Guid productID);

        // Token: 0x06006EF9 RID: 28409
        void SetGridColumnEditor(int columnIndex);

        // Token: 0x06006EFA RID: 28410
        void ShowMessage(string message);

        // Token: 0x06006EFB RID: 28411
        void UdateCopyProductBtnStatus();

        // Token: 0x06006EFC RID: 28412
        void UpdateCompanyCategoryBtnStatus();

        // Token: 0x06006EFD RID: 28413
        void UpdateCompanyFavoritesBtnStatus();

        // Token: 0x06006EFE RID: 28414
        void UpdateDeleteProductBtnStatus();

        // Token: 0x06006EFF RID: 28415
        void UpdateEditProductBtnStatus();

        // Token: 0x06006F00 RID: 28416
        void UpdateNewProductBtnStatus();

        // Token: 0x06006F01 RID: 28417
        void UpdateProductFavoritesBtnStatus();

        // Token: 0x06006F02 RID: 28418
        void UpdateSelectBtnStatus();
    }
}
