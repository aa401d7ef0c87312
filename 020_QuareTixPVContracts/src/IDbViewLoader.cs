using System;
using System.Collections.Generic;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AF4 RID: 2804
    public interface IDbViewLoader
    {
        // Token: 0x06006DFF RID: 28159
        void ExportDb();

        // Token: 0x06006E00 RID: 28160
        void ImportDb();

        // Token: 0x06006E02 RID: 28162
        List<IProduct> LoadInvGridView(bool readOnly, List<Guid> selectedProductIDs, ref bool ok, Func<IProduct, bool> enhancedConstraints);

        // Token: 0x06006E05 RID: 28165
        IProduct LoadPVModuleView(bool readOnly, Guid selectedProductID, ref bool ok, bool withProductSelection);

        // Token: 0x06006E08 RID: 28168
        int LoadProductEditView(Guid ProductTypeId, Guid productID, bool readOnly, bool isNewProduct);

        /// <summary>
        /// Takes the demand tariff view model as its own type, unlike EditDbItem which accepts any
        /// object. Returns an int, as the other edit and load calls here do.
        /// </summary>
        int EditDemandTarif(DbDemandTarifEditViewModel demandTariffViewModel);

        // Token: 0x06006E0E RID: 28174
        int EditDbItem(object viewModel);

        // Token: 0x06006E0F RID: 28175
        void EditListsElements(DbListEditViewModel dbListEditViewModel);

        // Token: 0x06006E10 RID: 28176
        Dictionary<Guid, string> EditCompanies(ref Guid selectedId);

        // Token: 0x06006E12 RID: 28178
        IProduct LoadSelectionViewFromProductType(Guid productypeId, Guid selectedProductId);

        // Token: 0x06006E14 RID: 28180
        bool ConfigureFavorites(Guid productTypeId);
    }
}
