/*
 * Shows a tree of items from the DBProductViewModel on the left and a bound product grid on the
 * right, and hands every user action to an IProductPresenter. The presenter pushes data in through
 * setters such as ProductTable and CompanyDataSet, and calls the Update…BtnStatus methods so the
 * form rereads its Can… flags. Grid selection flows back as _Presenter.SelectedProductID, taken
 * from the "ID" column of the row's DataRowView. Tree selection goes to
 * TreeViewItemViewModel.OnTreeViewItemSelect and then the grid is reformatted.
 * TreeViewItemViewModel must be assigned before FillTreeView runs or a tree node is selected.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTree;

namespace QuareTix.PV.Main.GUI {

	public partial class FormProduct : Form, IProductView {
		/// <summary>
		/// Source of all Can… flags and the target of every action; the form keeps no product state
		/// of its own apart from the grid binding.
		/// </summary>
		private readonly IProductPresenter _Presenter;

		/// <summary>
		/// Set only while SelectCompany selects a node from code, so UltraTreeBetreiber_AfterSelect
		/// returns early instead of calling back into the view model.
		/// </summary>
		private bool _SuppressEvents;

		/// <summary>
		/// The Tag is set before GuiConfig.Instance.ConfigureControls runs, so that call already
		/// sees it. Visible is forced to false afterwards, so the CRC checkbox stays hidden
		/// whatever configuration did. InitializeUI and InitializeUserCreatedSelection read the
		/// presenter, so they must come after _Presenter is assigned.
		/// </summary>
		public FormProduct(IProductPresenter iProductPresenter) {
			Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
			InitializeComponent();
			chbCrcSelection.Tag = "CrcSelection";
			GuiConfig.Instance.ConfigureControls(this);
			chbCrcSelection.Visible = false;

			_Presenter = iProductPresenter;
			Text = iProductPresenter.CaptionText;

			Cursor.Current = Cursors.Default;

			UltraTreeBetreiber.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.Standard;

			InitializeUI();
			InitializeUserCreatedSelection();
		}

		/// <summary>
		/// The wait cursor is set before the suppression check, and the finally block resets it on
		/// every path, early returns included.
		/// </summary>
		private void UltraTreeBetreiber_AfterSelect(object sender, SelectEventArgs e) {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;

				if (_SuppressEvents)
					return;
				if (e.NewSelections.Count == 0)
					return;

				// Only the first new selection is forwarded. Its Tag is the ITreeViewItemViewModel
				// that InsertNode stored on the node.
				TreeViewItemViewModel.OnTreeViewItemSelect(null, e.NewSelections[0].Tag);

				FormatProductGrid();
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region IProductView Members

		/// <summary>
		/// Rebuilds the whole tree from TreeViewItemViewModel.TreeViewViewModel inside
		/// BeginUpdate/EndUpdate, so it repaints once, and leaves every node expanded.
		/// </summary>
		public void FillTreeView() {
			UltraTreeBetreiber.BeginUpdate();

			UltraTreeBetreiber.Nodes.Clear();
			foreach (ITreeViewItemViewModel treeViewItemViewModel1 in TreeViewItemViewModel.TreeViewViewModel) {
				InsertNode(null, treeViewItemViewModel1);
			}

			UltraTreeBetreiber.ExpandAll();
			UltraTreeBetreiber.EndUpdate();
		}

		public void UpdateCompanyCategoryBtnStatus() {
			btnDeleteCategory.Enabled = _Presenter.CanDeleteProduct;
			btnEditProduct.Enabled = _Presenter.CanEditProduct;
			btnOK.Enabled = _Presenter.CanOk;

			icmDeleteCategory.Enabled = _Presenter.CanDeleteProduct;
			icmEditProduct.Enabled = _Presenter.CanEditProduct;
		}

		public void UpdateProductFavoritesBtnStatus() {
			bool lCanAddProductToFavorites = _Presenter.CanAddProductToFavorites;
			var lCanRemoveFromFavorites = _Presenter.CanRemoveProductFromFavorites;
			uNRemoveProductFromFavorites.Enabled = lCanRemoveFromFavorites;
			uNAddProductToFavorites.Enabled = lCanAddProductToFavorites;

			icmMoveToFavorites.Enabled = lCanAddProductToFavorites;

			icmRemoveProductFromFavorites.Enabled = lCanRemoveFromFavorites;
		}

		public void UpdateCompanyFavoritesBtnStatus() {
			bool lCanRemoveCompanyFromFavorites = _Presenter.CanRemoveCompanyFromFavorites;
			bool lCanAddCompanyToFavorites = _Presenter.CanAddCompanyToFavorites;
			btnRemoveFromfavorites.Enabled = lCanRemoveCompanyFromFavorites;
			btnMoveToFavorites.Enabled = lCanAddCompanyToFavorites;

			// icmMoveToFavorites is also set by UpdateProductFavoritesBtnStatus, so its state
			// follows whichever of the two methods was called last.
			icmMoveToFavorites.Enabled = lCanAddCompanyToFavorites;
			icmAddCompanyToFavorites.Enabled = lCanAddCompanyToFavorites;

			icmRemoveCompanyFromFavorites.Enabled = lCanRemoveCompanyFromFavorites;
		}

		public void UdateCopyProductBtnStatus() {
			bool lCanCopyProduct = _Presenter.CanCopyProduct;
			btnCopyProduct.Enabled = lCanCopyProduct;
			icmCopyProduct.Enabled = lCanCopyProduct;
		}

		public void UpdateEditProductBtnStatus() {
			bool lCanEditProduct = _Presenter.CanEditProduct;
			icmEditProduct.Enabled = lCanEditProduct;
			btnEditProduct.Enabled = lCanEditProduct;
		}

		public void UpdateDeleteProductBtnStatus() {
			bool lCanDeleteProduct = _Presenter.CanDeleteProduct;
			icmDeleteCategory.Enabled = lCanDeleteProduct;
			btnDeleteCategory.Enabled = lCanDeleteProduct;
		}

		public void UpdateNewProductBtnStatus() {
			bool lCanNewProduct = _Presenter.CanNewProduct;
			btnNewCategory.Enabled = lCanNewProduct;
			icmNewProduct.Enabled = lCanNewProduct;
		}

		/// <summary>
		/// Both selection buttons follow the single CanChangeProductSelection flag.
		/// </summary>
		public void UpdateSelectBtnStatus() {
			btnAdd.Enabled = _Presenter.CanChangeProductSelection;
			btnRemove.Enabled = _Presenter.CanChangeProductSelection;
		}
		/// <summary>
		/// Sets the check state of the CRC checkbox. The constructor keeps the checkbox itself
		/// hidden.
		/// </summary>
		public bool CrcVisible {
			set { chbCrcSelection.Checked = value; }
		}

		public void UpdateButtonStatus() {
		}

		public bool OKBtnEnabled {
			set { btnOK.Enabled = value; }
		}

		public bool DeleteBtnEnabled {
			set { btnDeleteCategory.Enabled = value; }
		}

		/// <summary>
		/// Expects at least two root nodes and indexes Nodes[1]. Guid.Empty preselects that root
		/// node itself. Any other id is matched against the children of Nodes[1] by comparing the
		/// Id strings of their view models. If nothing matches, the selection is left unchanged.
		/// Events are suppressed for the duration.
		/// </summary>
		public void SelectCompany(Guid companyId) {
			_SuppressEvents = true;

			UltraTreeNode lTreeNode = null;
			if (companyId.Equals(Guid.Empty)) {
				lTreeNode = UltraTreeBetreiber.Nodes[1];
			}
			foreach (UltraTreeNode lTreeNode1 in UltraTreeBetreiber.Nodes[1].Nodes) {
				if (( (ITreeViewItemViewModel)lTreeNode1.Tag ).Id.ToString().Equals(companyId.ToString())) {
					lTreeNode = lTreeNode1;
					break;
				}
			}
			if (lTreeNode != null) {
				lTreeNode.Selected = true;
				UltraTreeBetreiber.ActiveNode = lTreeNode;
				UltraTreeBetreiber.TopNode = lTreeNode;
			}
			_SuppressEvents = false;
		}

		/// <summary>
		/// Activates the row whose ID equals _Presenter.SelectedProductID. If no row matches, the
		/// first row is activated and its ID is written back to the presenter. An empty grid leaves
		/// both the grid and the presenter unchanged.
		/// </summary>
		public void SelectProduct(Guid productId) {
			foreach (UltraGridRow row in GridGridBetreiber.Rows) {
				var lProductID = new Guid(( (DataRowView)( row ).ListObject ).Row["ID"].ToString());
				if (lProductID.Equals(_Presenter.SelectedProductID)) {
					GridGridBetreiber.ActiveRow = row;
					return;
				}
			}
			if (GridGridBetreiber.Rows.Count > 0) {
				_Presenter.SelectedProductID = new Guid(
					( (DataRowView)GridGridBetreiber.Rows[0].ListObject ).Row["ID"].ToString());
				GridGridBetreiber.ActiveRow = GridGridBetreiber.Rows[0];
			}
		}

		/// <summary>
		/// Binds the tree straight to a DataSet, as an alternative to building nodes from the view
		/// model in FillTreeView.
		/// </summary>
		public DataSet CompanyDataSet {
			set {
				UltraTreeBetreiber.BeginUpdate();
				UltraTreeBetreiber.DataSource = value;
				UltraTreeBetreiber.ExpandAll();
				UltraTreeBetreiber.EndUpdate();
			}
		}

		public DataTable ProductTable {
			set {
				var lOverallWatch = new Stopwatch();
				lOverallWatch.Start();

				GridGridBetreiber.BeginUpdate();
				// Assigning the DataSource makes the grid raise InitializeLayout, which hides
				// columns and reorders them. FormatProductGrid therefore runs after the binding,
				// on the new columns.
				GridGridBetreiber.DataSource = value;
				GridGridBetreiber.EndUpdate();

				FormatProductGrid();

				lOverallWatch.Stop();
				long lMsec = lOverallWatch.ElapsedMilliseconds;
			}
		}

		public DataTable ProductTypeTable {
			set { }
		}

		public bool UserDefinedSelected {
			set { chbOnlyUser.Checked = value; }
		}

		public bool WithNotAvailableSelected {
			set { chbWithNotAvailable.Checked = value; }
		}

		/// <summary>
		/// Invoked with this form both from F1 (HelpRequested) and from the help button. When it is
		/// null, both do nothing.
		/// </summary>
		public AlsavexShowHelp OnShowHelp {
			get;
			set;
		}

		/// <summary>
		/// Opens the grid for editing, although the designer sets it read-only. The given column gets edit
		/// activation and its default display style back, and InitializeLayout
		/// had set it to plain text.
		/// </summary>
		public void SetGridColumnEditor(int columnIndex) {
			// CellClickAction and AllowUpdate are set at layout level and so apply to every
			// column. Only the given column gets AllowEdit; the others keep ActivateOnly from
			// InitializeLayout. A columnIndex outside the band's columns throws.
			GridGridBetreiber.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			GridGridBetreiber.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;

			GridGridBetreiber.DisplayLayout.Bands[0].Columns[columnIndex].CellActivation = Activation.AllowEdit;
			GridGridBetreiber.DisplayLayout.Bands[0].Columns[columnIndex].CellDisplayStyle = CellDisplayStyle.Default;
		}

		public void ShowMessage(string message) {
			MessageBox.Show(message);
		}

		/// <summary>
		/// Only false has an effect: OK is hidden, Cancel becomes a close button, and Help moves to
		/// 6 pixels left of Cancel. For example, Cancel.Left 500 and Help width 80 give Help.Left
		/// 414.
		/// </summary>
		public bool WithProductSelection {
			set {
				if (!value) {
					btnOK.Visible = false;
					btnCancel.Text = Resources.RS_Schliessen;
					btnHelp.Left = btnCancel.Left - btnHelp.Width - 6;
				}
			}
		}

		#endregion

		public DBProductViewModel TreeViewItemViewModel { private get; set; }

		/// <summary>
		/// Each node gets a fresh Guid as its key, so keys stay unique even when captions or
		/// view-model ids repeat. Children are added depth first by recursion. The Tag keeps the
		/// view model for AfterSelect and SelectCompany.
		/// </summary>
		private void InsertNode(UltraTreeNode parentNode, ITreeViewItemViewModel treeViewItemViewModel) {
			var lNewNode = new UltraTreeNode(Guid.NewGuid().ToString(), treeViewItemViewModel.Caption);
			lNewNode.Tag = treeViewItemViewModel;
			lNewNode.LeftImages.Add(treeViewItemViewModel.Picture);

			if (parentNode == null) {
				UltraTreeBetreiber.Nodes.Add(lNewNode);
			}
			else {
				parentNode.Nodes.Add(lNewNode);
			}

			if (treeViewItemViewModel.Childs.Count == 0) {
				return;
			}

			foreach (ITreeViewItemViewModel lTreeViewItemViewModel2 in treeViewItemViewModel.Childs) {
				InsertNode(lNewNode, lTreeViewItemViewModel2);
			}
		}

		/// <summary>
		/// The checkbox handlers use Click, which fires on user clicks, so setting Checked from
		/// code through UserDefinedSelected or WithNotAvailableSelected does not push the value
		/// back to the presenter. The tree is suspended so that any tree changes the presenter
		/// makes repaint once.
		/// </summary>
		private void CheckBoxOnlyCrcValidProducts_Click(object sender, EventArgs e) {
			UltraTreeBetreiber.BeginUpdate();
			_Presenter.OnlyCecCertifiedProducts = chbCrcSelection.Checked;
			UltraTreeBetreiber.EndUpdate();
		}

		private void CheckBoxOnlyUserDefinied_Click(object sender, EventArgs e) {
			UltraTreeBetreiber.BeginUpdate();
			_Presenter.OnlyUserDefinied = chbOnlyUser.Checked;
			UltraTreeBetreiber.EndUpdate();
		}

		private void CheckBox2_Click(object sender, EventArgs e) {
			UltraTreeBetreiber.BeginUpdate();
			_Presenter.WithNotAvailableProducts = chbWithNotAvailable.Checked;
			UltraTreeBetreiber.EndUpdate();
		}

		private void AddCompanyToCategoryInTree_Click(object sender, EventArgs e) {
			UltraTreeBetreiber.BeginUpdate();
			_Presenter.AddCompanyToCategory();
			UltraTreeBetreiber.EndUpdate();
		}

		private void RemoveCompanyFromCategoryInTree_Click(object sender, EventArgs e) {
			UltraTreeBetreiber.BeginUpdate();
			_Presenter.RemoveCompanyFromCategory();
			UltraTreeBetreiber.EndUpdate();
		}

		private void DeleteCompanyFromCategory_Click(object sender, EventArgs e) {
			DeleteCompanyFromCategory();
		}

		private void RemoveCompany_Click(object sender, EventArgs e) {
			DeleteCompanyFromCategory();
		}

		/// <summary>
		/// Shared by two click handlers. The grid is suspended while the presenter changes the
		/// rows.
		/// </summary>
		private void DeleteCompanyFromCategory() {
			GridGridBetreiber.BeginUpdate();
			_Presenter.RemoveCompanyFromCategory();
			GridGridBetreiber.EndUpdate();
		}

		private void AddCompanyToCategory_Click(object sender, EventArgs e) {
			AddCompanyToCategory();
		}

		private void MoveCompanyToCategory_Click(object sender, EventArgs e) {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
				AddCompanyToCategory();
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		private void AddCompanyToCategory() {
			GridGridBetreiber.BeginUpdate();
			_Presenter.AddCompanyToCategory();
			GridGridBetreiber.EndUpdate();
		}

		private void btnNew_Click(object sender, EventArgs e) {
			NewProduct();
		}

		private void ColumnChooser_Click(object sender, EventArgs e) {
			GridGridBetreiber.ShowColumnChooser(Resources.Spaltenauswahl);
		}

		/// <summary>
		/// Reads the editor's value rather than the cell's, because during CellChange the edit has
		/// not yet been committed to the cell. The row's ID becomes the presenter's selection
		/// before it is added to or removed from the selection list.
		/// </summary>
		private void UltraGridBetreiber_CellChange(object sender, CellEventArgs e) {
			UltraGridRow row = GridGridBetreiber.ActiveRow;
			_Presenter.SelectedProductID = new Guid(( (DataRowView)row.ListObject ).Row["ID"].ToString());
			bool lChecked = e.Cell.Column.Editor.Value.ToBool();
			OnProductSelectedPropertyChanged(_Presenter.SelectedProductID, lChecked);
		}

		/// <summary>
		/// In selection mode a double-click first adds the clicked product. Setting DialogResult
		/// then closes the modal dialog. Visible columns are saved only on the OK path.
		/// </summary>
		private void GridGridBetreiber_DoubleClickCell(object sender, DoubleClickCellEventArgs e) {
			if (_Presenter.CanShowProductSelection) {
				UltraGridRow lRow = GridGridBetreiber.ActiveRow;
				_Presenter.SelectedProductID = new Guid(( (DataRowView)lRow.ListObject ).Row["ID"].ToString());
				OnProductSelectedPropertyChanged(_Presenter.SelectedProductID, true);
			}
			if (_Presenter.CanOk) {
				DialogResult = DialogResult.OK;
				SaveVisibleColumns();
			}
			else {
				DialogResult = DialogResult.Cancel;
			}
		}

		/// <summary>
		/// true adds the presenter's selected product to its selection list and false removes it.
		/// The tree is suspended around the change.
		/// </summary>
		private void OnProductSelectedPropertyChanged(Guid productID, bool selected) {
			UltraTreeBetreiber.BeginUpdate();
			if (selected) {
				_Presenter.AddSelectedProductToSelectionList();
			}
			else {
				_Presenter.RemoveSelectedProductFromSelectionList();
			}
			UltraTreeBetreiber.EndUpdate();
		}

		private void UltraGridBetreiber_AfterCellActivate(object sender, EventArgs e) {
			UltraGridRow row = GridGridBetreiber.ActiveRow;
			_Presenter.SelectedProductID = new Guid(( (DataRowView)row.ListObject ).Row["ID"].ToString());
		}

		/// <summary>
		/// Unlike the cell handlers, this handler checks for a missing active row, because a
		/// selection change can leave no row active.
		/// </summary>
		private void UltraGridBetreiber_AfterSelectChange(object sender, AfterSelectChangeEventArgs e) {
			UltraGridRow lRow = GridGridBetreiber.ActiveRow;
			if (lRow != null) {
				_Presenter.SelectedProductID = new Guid(( (DataRowView)lRow.ListObject ).Row["ID"].ToString());
			}
		}

		private void CopyCompanyToFavorites_Click(object sender, EventArgs e) {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
				_Presenter.AddCompanyToFavorites();
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		private void icmAddCompanyToFavorites_Click(object sender, EventArgs e) {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
				_Presenter.AddCompanyToFavorites();
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		private void icmRemoveCompanyFromFavorites_Click(object sender, EventArgs e) {
			_Presenter.RemoveCompanyFromFavorites();
		}

		private void CopyProduct_Click(object sender, EventArgs e) {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
				_Presenter.CopyProduct();
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		private void icmCopyProduct_Click(object sender, EventArgs e) {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
				_Presenter.CopyProduct();
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		private void DeleteProduct_Click(object sender, EventArgs e) {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
				DeleteProduct();
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		private void btnDelete_Click(object sender, EventArgs e) {
			DeleteProduct();
		}

		/// <summary>
		/// Any answer other than OK leaves the data untouched; the finally block still restores the
		/// cursor.
		/// </summary>
		private void DeleteProduct() {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
				if (MessageBox.Show(Resources.WollenSieDieAuswahlLoeschen, Resources.rs_Bestaetigung, MessageBoxButtons.OKCancel) !=
				    DialogResult.OK) {
					return;
				}

				GridGridBetreiber.BeginUpdate();
				_Presenter.DeleteProduct();
				GridGridBetreiber.EndUpdate();
				// If the presenter's selected product is no longer in the grid, SelectProduct
				// falls back to the first row.
				SelectProduct(Guid.Empty);
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		private void EditProduct_Click(object sender, EventArgs e) {
			_Presenter.ShowSelectedProduct();
		}

		private void FavorisierterBetreiber_Click(object sender, EventArgs e) {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
				_Presenter.RemoveCompanyFromFavorites();
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		private void FavorisierteFirma_Click(object sender, EventArgs e) {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
				_Presenter.RemoveProductFromFavorites();
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		private void icmRemoveProductFromFavorites_Click(object sender, EventArgs e) {
			_Presenter.RemoveProductFromFavorites();
		}

		private void moveCompanyToFavorites_Click(object sender, EventArgs e) {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
				_Presenter.AddProductToFavorites();
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		private void MoveProductToFavorite_Click(object sender, EventArgs e) {
			_Presenter.AddProductToFavorites();
		}

		private void NewProduct_Click(object sender, EventArgs e) {
			NewProduct();
		}

		private void NewProduct() {
			try {
				Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
				GridGridBetreiber.BeginUpdate();
				_Presenter.NewProduct();
				GridGridBetreiber.EndUpdate();
				SelectProduct(_Presenter.SelectedProductID);
			}
			finally {
				Cursor.Current = Cursors.Default;
			}
		}

		/// <summary>
		/// The button is disabled during the call to block repeated clicks. Both the tree and the
		/// grid are suspended, because the presenter may change both, and they are resumed in
		/// reverse order.
		/// </summary>
		private void RemoveCompanyFromCategory_Click(object sender, EventArgs e) {
			btnRemove.Enabled = false;

			UltraTreeBetreiber.BeginUpdate();
			GridGridBetreiber.BeginUpdate();

			_Presenter.RemoveCompanyFromCategory();

			GridGridBetreiber.EndUpdate();
			UltraTreeBetreiber.EndUpdate();

			btnRemove.Enabled = true;
		}

		private void btnAdd_Click(object sender, EventArgs e) {
			btnAdd.Enabled = false;

			UltraTreeBetreiber.BeginUpdate();
			GridGridBetreiber.BeginUpdate();

			_Presenter.AddCompanyToCategory();

			GridGridBetreiber.EndUpdate();
			UltraTreeBetreiber.EndUpdate();

			btnAdd.Enabled = true;
		}

		private void btnEdit_Click(object sender, EventArgs e) {
			_Presenter.ShowSelectedProduct();
		}

		/// <summary>
		/// DialogResult is reset to None first, so the form stays open until OnOk has returned. If
		/// OnOk throws, the result stays None and the dialog does not close.
		/// </summary>
		private void btnOK_Click(object sender, EventArgs e) {
			DialogResult = DialogResult.None;
			_Presenter.OnOk();
			SaveVisibleColumns();
			DialogResult = DialogResult.OK;
		}

		private void txtSearch_TextClear(object sender, EventArgs e) {
			txtSearch.Text = string.Empty;
		}

		/// <summary>
		/// Filters only while the box has focus, so text set from code, such as the clear on Leave,
		/// does not refilter through this path.
		/// </summary>
		private void txtSearch_TextChanged(object sender, EventArgs e) {
			if (!txtSearch.Focused)
				return;

			GridGridBetreiber.BeginUpdate();
			_Presenter.FilterProduct(txtSearch.Text);
			GridGridBetreiber.EndUpdate();
		}

		/// <summary>
		/// The chooser lists only hidden columns. It opens at 300 × 400, centered on screen, in the
		/// form's colours and font.
		/// </summary>
		private void BeforeColumnChooserDisplayed(object sender, BeforeColumnChooserDisplayedEventArgs e) {
			e.Dialog.ColumnChooserControl.DisplayLayout.Appearance.BackColor = ColorsPV.Instance.BackGround;
			e.Dialog.ColumnChooserControl.Font = GuiConfig.Instance.AlsavexFont;
			e.Dialog.ColumnChooserControl.Style = ColumnChooserStyle.HiddenColumnsOnly;
			e.Dialog.Width = 300;
			e.Dialog.Height = 400;
			e.Dialog.StartPosition = FormStartPosition.CenterScreen;
		}

		/// <summary>
		/// A right-click makes the row under the pointer active and selected before the context
		/// menu opens. Clicks on headers, empty space or non-data rows such as group-by rows leave
		/// the selection as it was.
		/// </summary>
		private void ultraGrid_MouseDown(object sender, MouseEventArgs e) {
			if (e.Button != MouseButtons.Right)
				return;

			var lInfo = this.GridGridBetreiber.DisplayLayout.UIElement.ElementFromPoint(e.Location);
			var lGridRow = (UltraGridRow)lInfo.GetContext(typeof(UltraGridRow));
			if (lGridRow == null || !lGridRow.IsDataRow)
				return;

			this.GridGridBetreiber.ActiveRow = lGridRow;
			lGridRow.Selected = true;
		}

		/// <summary>
		/// Every column starts hidden. A column is offered in the column chooser only if its key is
		/// a value in AllVisibleColumnsDict, and "ID" is never offered.
		/// </summary>
		private void UltraGridBetreiber_InitializeLayout(object sender, InitializeLayoutEventArgs e) {
			var lVisibleColumnsDict = _Presenter.VisibleColumnsDict;
			foreach (UltraGridColumn gridColumn in GridGridBetreiber.DisplayLayout.Bands[0].Columns) {
				gridColumn.Hidden = true;

				gridColumn.ExcludeFromColumnChooser = _Presenter.AllVisibleColumnsDict.ContainsValue(gridColumn.Key)
					                                      ? ExcludeFromColumnChooser.False
					                                      : ExcludeFromColumnChooser.True;

				if (gridColumn.Key.Equals("ID")) {
					gridColumn.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
				}
			}

			// The Where condition does not depend on the key. It passes every key when the band
			// has columns and none when it has none. Keys are shown in the order the dictionary
			// yields them. For example, values "Name" then "Price" give Name position 0 and Price
			// position 1. Each shown column is read-only plain text.
			int lVisiblePosition = 0;
			foreach (string lKey in
				lVisibleColumnsDict.Select(kvp => kvp.Value)
				                   .Where(key => GridGridBetreiber.DisplayLayout.Bands[0].Columns.Count != 0)) {
				GridGridBetreiber.DisplayLayout.Bands[0].Columns[lKey].CellActivation = Activation.ActivateOnly;
				GridGridBetreiber.DisplayLayout.Bands[0].Columns[lKey].CellDisplayStyle = CellDisplayStyle.PlainText;
				GridGridBetreiber.DisplayLayout.Bands[0].Columns[lKey].Hidden = false;
				GridGridBetreiber.DisplayLayout.Bands[0].Columns[lKey].Header.VisiblePosition = lVisiblePosition++;
				GridGridBetreiber.DisplayLayout.Bands[0].Columns[lKey].Layout.Override.RowSelectorAppearance.BackColor =
					ColorsPV.Instance.Selection;
				GridGridBetreiber.DisplayLayout.Bands[0].Columns[lKey].Layout.Override.SelectedCellAppearance.BackColor =
					ColorsPV.Instance.Selection;
				GridGridBetreiber.DisplayLayout.Bands[0].Columns[lKey].Layout.Override.SelectedRowAppearance.BackColor =
					ColorsPV.Instance.Selection;
				GridGridBetreiber.DisplayLayout.Bands[0].Columns[lKey].Layout.Override.RowEditTemplateUIType = RowEditTemplateUIType.Default;
			}
		}

		/// <summary>
		/// Sets the width of column 1 in selection mode, otherwise column 0, to 300. Any exception,
		/// such as a band without columns before data is bound, is swallowed.
		/// </summary>
		private void FormatProductGrid() {
			try {
				GridGridBetreiber.DisplayLayout.Bands[0].Columns[_Presenter.CanShowProductSelection ? 1 : 0].Width = 300;
			}
			catch {
			}
		}

		/// <summary>
		/// Passes the keys of the non-hidden columns in the band's column order, not in their
		/// on-screen header positions.
		/// </summary>
		private void SaveVisibleColumns() {
			var lVisibleColumnsDictKeys = GridGridBetreiber.DisplayLayout.Bands[0].Columns
				.Cast<UltraGridColumn>()
				.Where(c => !c.Hidden)
				.Select(c => c.Key)
				.ToList();

			_Presenter.SaveVisibleColumns(lVisibleColumnsDictKeys);
		}

		private void InitializeUserCreatedSelection() {
			chbOnlyUser.Enabled = _Presenter.CanSelectUserCreated;
		}

		/// <summary>
		/// Outside selection mode the designer layout stays as it is. In selection mode the Add and
		/// Remove buttons take columns 0 and 1 of tableLayoutPanel15, where the two filter
		/// checkboxes were, and the checkboxes move into the button panel.
		/// </summary>
		private void InitializeUI() {
			if (!_Presenter.CanShowProductSelection) {
				return;
			}

			btnAdd.Visible = true;
			btnRemove.Visible = true;

			tableLayoutPanel15.Controls.Remove(chbOnlyUser);
			tableLayoutPanel15.Controls.Remove(chbWithNotAvailable);
			pnlButtons.Controls.Remove(btnAdd);
			pnlButtons.Controls.Remove(btnRemove);

			tableLayoutPanel15.Controls.Add(btnAdd);
			tableLayoutPanel15.Controls.Add(btnRemove);
			tableLayoutPanel15.SetColumn(btnAdd, 0);
			tableLayoutPanel15.SetColumn(btnRemove, 1);
			pnlButtons.Controls.Add(chbOnlyUser);
			pnlButtons.Controls.Add(chbWithNotAvailable);
		}

		private void FormProduct_HelpRequested(object sender, HelpEventArgs hlpevent) {
			if (OnShowHelp != null) {
				OnShowHelp(this);
			}
		}

		private void ShowHelp(object sender, EventArgs e) {
			if (OnShowHelp != null) {
				OnShowHelp(this);
			}
		}
	}
}
