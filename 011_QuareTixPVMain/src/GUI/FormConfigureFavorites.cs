/*
 * A view over DbConfigureFavoritesViewModel. Initialize fills both combo boxes from the view model
 * and binds the products and favorites grids to its two tables. After that, user actions are
 * forwarded as commands on the view model: combo selections, checkbox edits in either grid, the
 * four toolbar buttons and OK. ViewModel must be assigned before Initialize, because every loader
 * reads it.
 */
using System;
using System.Data;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.ViewModels;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;

namespace QuareTix.PV.Main.GUI
{
	public partial class FormConfigureFavorites : Form, IDbEditView<DbConfigureFavoritesViewModel>
	{
		public FormConfigureFavorites()
		{
			InitializeComponent();
			GuiConfig.Instance.ConfigureControls(this);
		}

		#region Interface
		public DbConfigureFavoritesViewModel ViewModel { get; set; }

		public void Initialize()
		{
			LoadCompanies();
			LoadProductTypes();
			BindData();
		}
		#endregion

		private void BindData()
		{
			gridProducts.DataSource = ViewModel.ProductOrTarifsTable;
			gridFavorites.DataSource = ViewModel.FavoritesTable;
		}

		private void OnOkClick(object sender, EventArgs e)
		{
		   ViewModel.OnOk.Execute(null);
		}

		#region Lists

		private void LoadProductTypes()
		{
			// Clearing first means an empty list leaves the combo box empty instead of still
			// showing the previous items.
			comboBoxProductType.DataSource = null;
			if (ViewModel.ProductTypes.Count > 0)
			{
				comboBoxProductType.DataSource = new BindingSource(ViewModel.ProductTypes, null);
				comboBoxProductType.DisplayMember = StringTable.Get("0");
				comboBoxProductType.ValueMember = StringTable.Get("1");
				// This is set after ValueMember so that the stored id is matched against the value
				// field of each item.
				comboBoxProductType.SelectedValue = ViewModel.SelectedProductTypeId;
				labelCompanyOrCountry.Text = ViewModel.CountryOrcompanyText;
			}
		}

		private void LoadCompanies()
		{
			comboBoxCompanyOrCountry.DataSource = null;
			if (ViewModel.CompaniesOrCountries.Count > 0)
			{
				comboBoxCompanyOrCountry.DataSource = new BindingSource(ViewModel.CompaniesOrCountries, null);
				comboBoxCompanyOrCountry.DisplayMember = StringTable.Get("2");
				comboBoxCompanyOrCountry.ValueMember = StringTable.Get("3");
			}
		}

		private void OnCountryOrTarifChanged(object sender, EventArgs e)
		{
			// SelectedIndexChanged also fires when DataSource is assigned in code. Acting only
			// while the box has focus limits the commands to user choices.
			if (!((Control) sender).Focused)
				return;


			// SelectedValue must render as Guid text, otherwise the Guid constructor throws.
			ViewModel.SelectedCompanyOrCountry = new Guid(comboBoxCompanyOrCountry.SelectedValue.ToString());
			ViewModel.OnCompanyOrTarifChange.Execute(null);
		}

		private void OnProductTypeChanged(object sender, EventArgs e)
		{
			if (!((Control) sender).Focused)
				return;


			ViewModel.SelectedProductTypeId = new Guid(comboBoxProductType.SelectedValue.ToString());
			ViewModel.OnProductTypeChange.Execute(null);
			// The company list and label are re-read after the command runs, so they show whatever
			// state the command left in the view model.
			LoadCompanies();
			labelCompanyOrCountry.Text = ViewModel.CountryOrcompanyText;
		}
		#endregion

		private void FormatGrid(UltraGrid grid)
		{
			// This overrides some designer settings, for example ResizeAllColumns becomes
			// ExtendLastColumn.
			grid.DisplayLayout.GroupByBox.Hidden = true;
			grid.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn;
			grid.DisplayLayout.Override.HeaderStyle = HeaderStyle.XPThemed;

			foreach (var col in grid.DisplayLayout.Bands[0].Columns)
			{
				// Every column starts read-only. Only the column matched below becomes editable,
				// so CellChange can only come from that column.
				col.CellActivation = Activation.NoEdit;
				col.Hidden = col.Key.Equals(StringTable.Get("4"));
				col.CellDisplayStyle = CellDisplayStyle.FullEditorDisplay;
				col.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
				if (col.Key.Equals(StringTable.Get("5")))
				{
					col.CellActivation = Activation.AllowEdit;
					col.CellDisplayStyle = CellDisplayStyle.Default;
				}
			}
		}

		private void OnPreSelectGridInitializeLayout(object sender, InitializeLayoutEventArgs e)
		{
			FormatGrid(gridProducts);
		}

		private void OnGridCellUpdate(object sender, CellEventArgs e)
		{
			// Both grids share this handler. Checking a cell in either grid adds the row's id to
			// the favorites, and unchecking removes it.
			var row = ((sender as UltraGrid).ActiveRow);

			var id = new Guid(((DataRowView) row.ListObject).Row[StringTable.Get("6")].ToString());

			// The value is read from the column's editor, which holds the value being edited while
			// the change is in progress.
			var bo = e.Cell.Column.Editor.Value.ToBool();
			if (bo)
			{
				ViewModel.OnAddFavorite.Execute(id);
			}
			else
			{
				ViewModel.OnRemoveFavorite.Execute(id);
			}
			
		}

		private void OnSelectedGridInitializeLayout(object sender, InitializeLayoutEventArgs e)
		{
			FormatGrid(gridFavorites);
		}

		private void OnSelectAllClick(object sender, EventArgs e)
		{
			ViewModel.OnSelectAll.Execute(null);
		}

		private void OnDeselectAllClick(object sender, EventArgs e)
		{
			ViewModel.OnDeSelectAll.Execute(null);
		}

		private void OnSelectAllFavoritesClick(object sender, EventArgs e)
		{
			ViewModel.OnSelectAllFav.Execute(null);
		}

		private void OnDeselectAllFavoritesClick(object sender, EventArgs e)
		{
			ViewModel.OnDeSelectAllFav.Execute(null);
		}
	}
}
