/*
 * Provides the economy page of a workflow wizard, where the user sets the solar electricity market
 * price, yearly price change rates and the demand tariff, and manages a grid of production
 * tariffs. All data lives in the shared ModelClass.Instance model. LoadPage runs InitializePage
 * and then EnableGUI, which pulls model values into the controls. The editors' ValueChanged
 * handlers write each change straight back to the model. Grid clicks open selection, info or
 * delete actions on ProductionTariffModels by row index. After most model changes the grid is
 * rebound and ErrorController.CollectErrorsAndSend is called so validation results are refreshed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using QuareTix.Common;
using QuareTix.PV.Main.EconomyPVSOL;
using System.Linq;
using System.Runtime.CompilerServices;
using QuareTix.PV.Main.WorkflowManager;

namespace QuareTix.PV.Main.GUI
{
    public class ucEconomy : Page
    {
        /// <summary>
        /// Currency symbol of the current culture, read once in the constructor and used only in
        /// the solar price unit label, for example "Ct/€" under a German culture.
        /// </summary>
        public string Currency;
        /// <summary>
        /// Created anew on every InitializePage call, so it is null until LoadPage has run at least
        /// once.
        /// </summary>
        private EconomyPVSOL.EconomyPresenter economyPresenter;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel;
        private System.Windows.Forms.Button buttonEconomyInput;
        private System.Windows.Forms.ImageList imageList;
        private System.Windows.Forms.Label labelEconomyInput;
        private System.Windows.Forms.Button buttonSelectDemandTariff;
        private System.Windows.Forms.Label labelFeedInTariffs;
        private System.Windows.Forms.PictureBox pictureBoxDemandTariffInfo;
        private System.Windows.Forms.Label labelDemandTariff;
        private System.Windows.Forms.Label labelDemandTariffName;
        private System.Windows.Forms.Label labelSolarPowerPrice;
        private System.Windows.Forms.Label labelSolarPowerPriceUnit;
        /// <summary>
        /// Solar market price editor; the designer limits it to the mask nnn.nn with a minimum of
        /// 0, and its value is stored in the model unscaled.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor UrStromMarktPreis;
        private System.Windows.Forms.Panel panelSolarPowerPrice;
        private System.Windows.Forms.Label labelStromPreisErhoehungUnit;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ueStromPreisErhoehung;
        private System.Windows.Forms.Label labelStromPreisErhoehung;
        private System.Windows.Forms.Panel panelProductionTariffs;
        private System.Windows.Forms.Panel panelDemandTariff;
        private System.Windows.Forms.Panel panelStromPreisErhoehung;
        private System.Windows.Forms.Label labelEinspeiseverguetung;
        private System.Windows.Forms.Label labelEigenverbrauchsverguetung;
        private System.Windows.Forms.Label labelGrundverguetung;
        private System.Windows.Forms.Panel panelEigenverbrauchsverguetung;
        private System.Windows.Forms.Panel panelGrundverguetung;
        private System.Windows.Forms.Panel panelEinspeiseverguetung;
        private System.Windows.Forms.Label labelEinspeiseverguetungUnit;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ueEinspeiseverguetung;
        private System.Windows.Forms.Label labelEigenverbrauchsverguetungUnit;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ueEigenverbrauchsverguetung;
        private System.Windows.Forms.Label labelGrundverguetungUnit;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ueGrundverguetung;
        private System.Windows.Forms.DataGridView dgvProductionTariffs;
        private System.Windows.Forms.Panel panelAddTariff;
        private System.Windows.Forms.Button buttonAddTariff;
        private System.Windows.Forms.DataGridViewTextBoxColumn columnTariffName;
        /// <summary>
        /// Infragistics date column at grid index 1; DisableDateCell casts column 1 to this
        /// column's base type, so the column order must not change.
        /// </summary>
        private Infragistics.Win.UltraDataGridView.UltraDateTimeEditorColumn columnValidFrom;
        private System.Windows.Forms.DataGridViewTextBoxColumn columnValidTo;
        private System.Windows.Forms.Panel panelSelectDemandTariff;
        private System.Windows.Forms.Panel panelTariffValidity;
        /// <summary>
        /// Mirrors EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum; when checked, the
        /// validity dates are tied to the commissioning date and the date cells are greyed and not
        /// editable.
        /// </summary>
        private System.Windows.Forms.CheckBox cbTariffValidityAsCommissioningDate;

        public ucEconomy(string caption) : base(caption)
        {
            this.Currency = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol;
            this.components = null;
            InitializeComponent();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void InitializePage()
        {
            // base.LoadPage runs before any controls are filled. LoadPage calls this method, so
            // the base implementation still runs once per page load.
            base.LoadPage();
            economyPresenter = new EconomyPVSOL.EconomyPresenter();
            // The designer sets MinValue to 0 on the four percentage editors; these runtime limits
            // of -100..100 replace that so negative yearly changes can be entered.
            ueStromPreisErhoehung.MinValue = -100;
            ueStromPreisErhoehung.MaxValue = 100;
            ueEinspeiseverguetung.MinValue = -100;
            ueEinspeiseverguetung.MaxValue = 100;
            ueEigenverbrauchsverguetung.MinValue = -100;
            ueEigenverbrauchsverguetung.MaxValue = 100;
            ueGrundverguetung.MinValue = -100;
            ueGrundverguetung.MaxValue = 100;
            // Assigning Checked raises CheckedChanged only when the value actually changes; that
            // handler writes the same value back and reapplies tariff validity.
            cbTariffValidityAsCommissioningDate.Checked = ModelClass.Instance.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum;
            // Called explicitly because no CheckedChanged event fires when the stored flag equals
            // the current checkbox state, and the date column styling would then stay stale.
            DisableDateCell();
        }

        /// <summary>
        /// True only while EnableGUI is pushing model values into the controls; it is reset at the
        /// end of that method.
        /// </summary>
        public bool PageIsLoading { get; set; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public override void LoadPage()
        {
            InitializePage();
            EnableGUI();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void DisplaySelectedDemandTariff()
        {
            labelDemandTariff.Text = Properties.Resources.RS_Bezugstarif;
            // Shows the tariff as "Name (UtilityCompanyName)" taken from the current
            // DemandTariffModel.
            labelDemandTariffName.Text = String.Format("{0} ({1})", ModelClass.Instance.DemandTariffModel.Name,
                                                 ModelClass.Instance.DemandTariffModel.UtilityCompanyName);
        }

        /// <summary>
        /// Toggles the demand tariff row and the price increase row together. Only the select
        /// button is hidden, its surrounding panel stays in the layout.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void ShowConsumptionTariffs(bool IsVisible)
        {
            labelDemandTariff.Visible = IsVisible;
            panelDemandTariff.Visible = IsVisible;
            buttonSelectDemandTariff.Visible = IsVisible;
            labelStromPreisErhoehung.Visible = IsVisible;
            panelStromPreisErhoehung.Visible = IsVisible;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void DrawTable()
        {
            DisplayValuesinDataGridView(dgvProductionTariffs);
        }

        /// <summary>
        /// Copies the model's tariff references into a new BindingList in the same order, so grid
        /// row n always corresponds to ProductionTariffModels[n]. Because this is a copy, later
        /// changes to the model list do not show in the grid until it is rebound.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private BindingList<ProductionTariffModel> Create_ProductionTarifls()
        {
            var prodTarifx = new BindingList<ProductionTariffModel>();
            var productionTariffList = ModelClass.Instance.ProductionTariffList.ProductionTariffModels;
            foreach (var tariff in productionTariffList)
            {
                prodTarifx.Add(tariff);
            }
            return prodTarifx;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void DisplayValuesinDataGridView(DataGridView dataGridView)
        {
            var prodList = Create_ProductionTarifls();

            // Only the three designer columns and the image columns added below appear; properties
            // of ProductionTariffModel get no automatic columns.
            dataGridView.AutoGenerateColumns = false;
            dataGridView.RowTemplate.Height = 25;
            // Replaces the designer's EditOnEnter, so a cell enters edit mode only through the
            // BeginEdit call in dgvProductionTariffs_CellClick.
            dataGridView.EditMode = DataGridViewEditMode.EditProgrammatically;
            // One 25 px header plus 25 px per row, applied to the grid and its panel so no
            // scrollbar appears. For example, 3 tariffs give 25 + 75 = 100 px, and an empty list
            // leaves only the header at 25 px.
            dataGridView.Parent.Height = dataGridView.Height = 25 + 25* prodList.Count;

            #region Spaltennamen Einspeisetarif

            // Name
            dataGridView.Columns[0].Name = "TarifName";
            dataGridView.Columns[0].HeaderText = Properties.Resources.RS_Tarifname;
            dataGridView.Columns[0].DataPropertyName = "Name";

            // Gelstungsdatum ab
            dataGridView.Columns[1].Name = "validFrom";
            dataGridView.Columns[1].HeaderText = Properties.Resources.RS_GueltigAb;
            dataGridView.Columns[1].DataPropertyName = "InUseFrom";

            // Gültigkeitsdatum bis
            dataGridView.Columns[2].Name = "validTo";
            dataGridView.Columns[2].HeaderText = Properties.Resources.RS_GueltigBis;
            dataGridView.Columns[2].DataPropertyName = "InUseUntil";

            // The data source is set after the columns are configured so their DataPropertyName
            // bindings apply on the first bind.
            dataGridView.DataSource = prodList;

            // The image columns are appended after the three bound columns, so their collection
            // indices are 3 (Info), 4 (Edit) and 5 (Delete). DisplayIndex only moves Info to the
            // left visually, and CellClick switches on these collection indices.
            AddInfoButton(dataGridView);
            AddAuswaehlenButton(dataGridView);
            AddDeleteButton(dataGridView);

            dataGridView.Update();

            #endregion Spaltennamen
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void AddInfoButton(DataGridView dataGridView1)
        {
            // The Contains check keeps repeated DisplayValuesinDataGridView calls from adding a
            // second Info column.
            if (!dataGridView1.Columns.Contains("Info"))
            {
                var btnInfoColumn = new DataGridViewImageColumn();

                Image image = Images.meldungen_info;
                btnInfoColumn.Name = "Info";
                btnInfoColumn.HeaderText = Properties.Resources.RS_Info;
                btnInfoColumn.Image = image;
                btnInfoColumn.ToolTipText = Properties.Resources.RS_TarifAnzeigen;
                btnInfoColumn.Width = 35;
                // Shown first on screen, but its ColumnIndex in cell events stays 3.
                btnInfoColumn.DisplayIndex = 0;

                dataGridView1.Columns.Add(btnInfoColumn);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void AddAuswaehlenButton(DataGridView dataGridView1)
        {
            // Same guard as for Info; this column is collection index 4 and opens the tariff
            // selection for the clicked row.
            if (!dataGridView1.Columns.Contains("Edit"))
            {
                var btnEditColumn = new DataGridViewImageColumn();

                Image image = Images.bearbeiten_button;
                btnEditColumn.Name = "Edit";
                btnEditColumn.HeaderText = String.Empty;
                btnEditColumn.ToolTipText = Properties.Resources.RS_TarifAuswaehlen;
                btnEditColumn.Width = 25;
                btnEditColumn.Image = image;
                btnEditColumn.DisplayIndex = 4;

                dataGridView1.Columns.Add(btnEditColumn);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void AddDeleteButton(DataGridView dataGridView1)
        {
            // Same guard; collection index 5, handled as delete in dgvProductionTariffs_CellClick.
            if (!dataGridView1.Columns.Contains("Delete"))
            {
                var btnDeleteColumn = new DataGridViewImageColumn();

                Image image = Images.loeschen_button;
                btnDeleteColumn.Name = "Delete";
                btnDeleteColumn.HeaderText = String.Empty;
                btnDeleteColumn.ToolTipText = Properties.Resources.RS_TarifLoeschen;
                btnDeleteColumn.Width = 25;
                btnDeleteColumn.Image = image;
                btnDeleteColumn.DisplayIndex = 5;

                dataGridView1.Columns.Add(btnDeleteColumn);
            }
        }

        /// <summary>
        /// Rebinds the grid to a fresh copy of the model list. This is the only way model list
        /// changes reach the grid, and it then reruns validation.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void GridView_RecreateList(DataGridView dataGridView1)
        {
            BindingList<ProductionTariffModel> prodList = Create_ProductionTarifls();
            dataGridView1.DataSource = prodList;
            dataGridView1.Update();

            // fehler prüfen
            ErrorHandling.ErrorController.Instance.CollectErrorsAndSend();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void AddNewProductionTariff()
        {
            // A blank ProductionTariffModel is appended first so AddProductionTariff can work on
            // an existing index, the new last one.
            List<ProductionTariffModel> productionTariffList = ModelClass.Instance.ProductionTariffList.ProductionTariffModels;
            productionTariffList.Add(new ProductionTariffModel());
            // The true flag makes the new entry start its use period at the chosen tariff's
            // ValidFrom date.
            bool add = AddProductionTariff(productionTariffList.Count - 1, true);
            if (!add)
            {
                // On cancel the placeholder is removed again, so no blank tariff is left in the
                // model.
                productionTariffList.RemoveAt(productionTariffList.Count - 1);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void DeleteProductionTariff(int rowIndex)
        {
            List<ProductionTariffModel> productionTariffList = ModelClass.Instance.ProductionTariffList.ProductionTariffModels;

            // A header click passes -1; in that case nothing is removed and the grid is not
            // rebuilt.
            if (rowIndex > -1)
            {
                productionTariffList.RemoveAt(rowIndex);

                // neu laden
                GridView_RecreateList(dgvProductionTariffs);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void UpdateTextAndValue_ucrSolarStromPreis(Double solarStromMarktPreis)
        {
            UrStromMarktPreis.Value = solarStromMarktPreis;
            labelSolarPowerPriceUnit.Text = String.Format("Ct/{0}", Currency);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void UpdateTextAndValue_uneNumericEditorStrom(Double stromPreisErhoehung)
        {
            // The model keeps the rate as a fraction and the editor shows percent, so 0.025 is
            // displayed as 2.5.
            ueStromPreisErhoehung.Value = stromPreisErhoehung*100;
            labelStromPreisErhoehungUnit.Text = String.Format("%/{0}", Properties.Resources.RS_Jahr);
        }

        /// <summary>
        /// The feed-in row is shown with a height of 40 only if at least one production tariff has
        /// feed-in range values. Otherwise the row collapses to height 0 and is hidden, and the
        /// editor value is left untouched.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void UpdateTextAndValueEinspeiseverguetung(Double preisaenderungsFaktorEinspeiseverguetung)
        {
            int row = tableLayoutPanel.GetRow(labelEinspeiseverguetung);
            List<ProductionTariffModel> productionTariffList = ModelClass.Instance.ProductionTariffList.ProductionTariffModels;
            foreach (var productionTariffModel in productionTariffList)
            {
                // FeedInTariff is dereferenced without a null check, unlike ConsumptionTariff and
                // GenerationTariff in the two methods below.
                int rangeValuesCount = productionTariffModel.FeedInTariff.RangeValues.Count;
                if (rangeValuesCount != 0)
                {
                    tableLayoutPanel.RowStyles[row].Height = 40;
                    labelEinspeiseverguetung.Visible = panelEinspeiseverguetung.Visible = true;
                    ueEinspeiseverguetung.Value = preisaenderungsFaktorEinspeiseverguetung * 100;
                    labelEinspeiseverguetungUnit.Text = String.Format("%/{0}", Properties.Resources.RS_Jahr);
                    // The first matching tariff is enough; the remaining tariffs are not checked.
                    return;
                }
            }
            labelEinspeiseverguetung.Visible = panelEinspeiseverguetung.Visible = false;
            tableLayoutPanel.RowStyles[row].Height = 0;
        }

        /// <summary>
        /// Same show-or-collapse rule as the feed-in row, keyed on tariffs that have a non-null
        /// ConsumptionTariff with range values.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void UpdateTextAndValueEigenverbrauchsverguetung(Double preisaenderungsfaktorEigenverbrauchsverguetung)
        {
            int row = tableLayoutPanel.GetRow(labelEigenverbrauchsverguetung);
            List<ProductionTariffModel> productionTariffList = ModelClass.Instance.ProductionTariffList.ProductionTariffModels;
            foreach (var productionTariffModel in productionTariffList)
            {
                if (productionTariffModel.ConsumptionTariff != null && productionTariffModel.ConsumptionTariff.RangeValues.Count != 0)
                {
                    tableLayoutPanel.RowStyles[row].Height = 40;
                    labelEigenverbrauchsverguetung.Visible = panelEigenverbrauchsverguetung.Visible = true;
                    ueEigenverbrauchsverguetung.Value = preisaenderungsfaktorEigenverbrauchsverguetung*100;
                    labelEigenverbrauchsverguetungUnit.Text = String.Format("%/{0}", Properties.Resources.RS_Jahr);
                    return;
                }
            }
            labelEigenverbrauchsverguetung.Visible = panelEigenverbrauchsverguetung.Visible = false;
            tableLayoutPanel.RowStyles[row].Height = 0;
        }

        /// <summary>
        /// Same rule again for GenerationTariff range values; the table row is found through the
        /// label's position, so moving the label in the designer moves the collapsed row with it.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void UpdateTextAndValueGrundverguetung(Double preisaenderungsfaktorGrundverguetung)
        {
            int row = tableLayoutPanel.GetRow(labelGrundverguetung);
            List<ProductionTariffModel> productionTariffList = ModelClass.Instance.ProductionTariffList.ProductionTariffModels;
            foreach (var productionTariffModel in productionTariffList)
            {
                if (productionTariffModel.GenerationTariff != null && productionTariffModel.GenerationTariff.RangeValues.Count != 0)
                {
                    tableLayoutPanel.RowStyles[row].Height = 40;
                    labelGrundverguetung.Visible = panelGrundverguetung.Visible = true;
                    ueGrundverguetung.Value = preisaenderungsfaktorGrundverguetung * 100;
                    labelGrundverguetungUnit.Text = String.Format("%/{0}", Properties.Resources.RS_Jahr);
                    return;
                }
            }
            labelGrundverguetung.Visible = panelGrundverguetung.Visible = false;
            tableLayoutPanel.RowStyles[row].Height = 0;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void UpdateTariffGueltigkeit()
        {
            // Passes the checkbox flag and the project's commissioning date to the tariff list,
            // which updates the tariffs' validity from them, then reruns validation.
            ModelClass.Instance.ProductionTariffList.UpdateTariffGueltigkeit(
                ModelClass.Instance.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum,
                ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value);

            ErrorHandling.ErrorController.Instance.CollectErrorsAndSend();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void DisableDateCell()
        {
            // Tied dates are drawn in dark grey to signal that they are read-only; otherwise the
            // normal control text color is used.
            var newColor = cbTariffValidityAsCommissioningDate.Checked ? Color.DarkGray : SystemColors.ControlText;
            dgvProductionTariffs.Columns[1].DefaultCellStyle.ForeColor = newColor;

            dgvProductionTariffs.Columns[2].DefaultCellStyle.ForeColor = newColor;

            // button col ausschalten von enabled /disabled dropdown 
            var uedCol = (Infragistics.Win.UltraDataGridView.UltraEditorButtonColumnBase)dgvProductionTariffs.Columns[1];
            var dateTimeEditor = (Infragistics.Win.DateTimeEditor)uedCol.Editor;
            // When the dates are tied, the calendar dropdown button is always drawn; otherwise it
            // appears only on mouse hover.
            dateTimeEditor.DropDownButtonDisplayStyle = cbTariffValidityAsCommissioningDate.Checked ? Infragistics.Win.ButtonDisplayStyle.Always : Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void EnableGUI()
        {
            // Set for the whole refresh; the editors' ValueChanged handlers still write every
            // assigned value back to the model.
            PageIsLoading = true;

            // Without consumption the demand tariff and price increase rows stay hidden and are
            // not filled.
            bool vis = ModelClass.Instance.SystemData.HasConsumption;
            var eco = ModelClass.Instance.EconomyModel;
            ShowConsumptionTariffs(vis);
            if (vis)
            {
                DisplaySelectedDemandTariff();
                UpdateTextAndValue_uneNumericEditorStrom(eco.StrompreisaenderungsFaktor);
            }
            
            // The grid is rebuilt before the factor rows, though those rows read the model list
            // directly rather than the grid.
            DrawTable();
            UpdateTextAndValue_ucrSolarStromPreis(eco.SolarElectricityMarketPrice);
            UpdateTextAndValueEinspeiseverguetung(eco.PreisaenderungsFaktorEinspeiseverguetung);
            UpdateTextAndValueEigenverbrauchsverguetung(eco.PreisaenderungsFaktorEigenverbrauchsverguetung);
            UpdateTextAndValueGrundverguetung(eco.PreisaenderungsFaktorGrundverguetung);

            PageIsLoading = false;
        }

        // ---------------
        // events
        // ---------------
        private void pictureBoxDemandTariffInfo_Click(object sender, EventArgs e)
        {
            var viewLoader = new DB.PVDBViewLoader();
            viewLoader.LoadDemandTarifViewInfo(ModelClass.Instance.DemandTariffModel);
        }


        /// <summary>
        /// rowIndex must be a valid index into ProductionTariffModels; callers pass only row
        /// indices greater than -1.
        /// </summary>
        private void GoProdDetailView(int rowIndex)
        {
            var viewLoader = new DB.PVDBViewLoader();
            viewLoader.LoadProductionTariffEditViewInfo(ModelClass.Instance.ProductionTariffList.ProductionTariffModels[rowIndex]);
        }

        private void buttonEconomyInput_Click(object sender, EventArgs e)
        {
            // The button is disabled while the input view is open, and the finally block
            // re-enables it even if ShowInputView throws.
            buttonEconomyInput.Enabled = false;
            try
            {
                economyPresenter.ShowInputView();
            }
            finally
            {
                buttonEconomyInput.Enabled = true;
            }
        }

        private void buttonSelectDemandTariff_Click(object sender, EventArgs e)
        {
            var viewLoader = new DB.PVDBViewLoader();
            // Opens the demand tariff picker with the current tariff's ID; a null result means the
            // user cancelled.
            DemandTariffModel demandTariffModel = viewLoader.LoadDemandTariffView(false, ModelClass.Instance.DemandTariffModel.ID, true);
            if (demandTariffModel != null)
            {
                // The flag is cleared on the model currently held, before the new model replaces
                // it.
                ModelClass.Instance.DemandTariffModel.NeedToSelectTariff = false;
                ModelClass.Instance.DemandTariffModel = demandTariffModel;
            }
            // Runs even after a cancel, so the label always matches the current model.
            DisplaySelectedDemandTariff();
            ErrorHandling.ErrorController.Instance.CollectErrorsAndSend();
        }

        /// <summary>
        /// Lets the user pick a tariff for an existing list slot and replaces that slot. It returns
        /// false on cancel without touching the model, and true after the slot and all dependent
        /// rows are updated.
        /// </summary>
        private bool AddProductionTariff(int rowIndex, bool setInUseFromToToday)
        {            
            List<ProductionTariffModel> productionTariffList = ModelClass.Instance.ProductionTariffList.ProductionTariffModels;
            ProductionTariffModel currentProductionTariffModel = productionTariffList[rowIndex];

            // Saved before the picker opens so a replaced tariff keeps the original start of use.
            DateTime origValidFrom = currentProductionTariffModel.InUseFrom;

            DB.PVDBViewLoader viewLoader = new DB.PVDBViewLoader();

            var newPT = viewLoader.LoadProductionTarifView(false, currentProductionTariffModel.ID, true);

            // Abbruch
            if (newPT == null)
                return false;

            // Ursprungsdaten übernehmen
            newPT.InUseFrom = origValidFrom;
            // For a newly added tariff, the saved start date is overridden with the picked
            // tariff's own ValidFrom.
            if (setInUseFromToToday)
            {
                newPT.InUseFrom = newPT.ValidFrom;
            }
            ModelClass.Instance.ProductionTariffList.ProductionTariffModels[rowIndex] = newPT;
            // Clears the list-level flag once any production tariff has been chosen.
            ModelClass.Instance.ProductionTariffList.NeedToSelectTariff = false;



            // aktualisieren
            GridView_RecreateList(dgvProductionTariffs);
            // A new tariff can add or remove feed-in, self-consumption or base range values, so
            // all three factor rows are re-evaluated.
            UpdateTextAndValueEinspeiseverguetung(ModelClass.Instance.EconomyModel.PreisaenderungsFaktorEinspeiseverguetung);
            UpdateTextAndValueEigenverbrauchsverguetung(ModelClass.Instance.EconomyModel.PreisaenderungsFaktorEigenverbrauchsverguetung);
            UpdateTextAndValueGrundverguetung(ModelClass.Instance.EconomyModel.PreisaenderungsFaktorGrundverguetung);
            UpdateTariffGueltigkeit();

            return true;
        }


        private void ueStromPreis_EditorActionExecuted(object sender, EventArgs e)
        {
            // Wired to ValueChanged, so every change to the editor writes the price to the model
            // immediately.
            ModelClass.Instance.EconomyModel.SolarElectricityMarketPrice = UrStromMarktPreis.Value.ToDouble();
        }

        private void ueStromPreisErhoehung_EditorActionExecuted(object sender, EventArgs e)
        {
            // Percent back to fraction, rounded to 4 decimals: an entry of 1.234 gives 0.01234,
            // stored as 0.0123.
            ModelClass.Instance.EconomyModel.StrompreisaenderungsFaktor = Math.Round(ueStromPreisErhoehung.Value.ToDouble() / 100, 4);
        }

        private void ucEconomy_Load(object sender, EventArgs e)
        {

        }

        private void ueEinspeiseverguetung_EditorActionExecuted(object sender, EventArgs e)
        {
            // Same percent-to-fraction conversion and rounding for the feed-in rate.
            ModelClass.Instance.EconomyModel.PreisaenderungsFaktorEinspeiseverguetung = Math.Round(ueEinspeiseverguetung.Value.ToDouble() / 100, 4);
        }

        private void ueEigenverbrauchsverguetung_EditorActionExecuted(object sender, EventArgs e)
        {
            // Same conversion for the self-consumption rate.
            ModelClass.Instance.EconomyModel.PreisaenderungsFaktorEigenverbrauchsverguetung = Math.Round(ueEigenverbrauchsverguetung.Value.ToDouble() / 100, 4);
        }

        private void ueGrundverguetung_EditorActionExecuted(object sender, EventArgs e)
        {
            // Same conversion for the base rate.
            ModelClass.Instance.EconomyModel.PreisaenderungsFaktorGrundverguetung = Math.Round(ueGrundverguetung.Value.ToDouble() / 100, 4);
        }

        private void buttonAddTariff_Click(object sender, EventArgs e)
        {
            AddNewProductionTariff();
            // A full refresh rather than only a grid rebind, because adding a tariff changes the
            // grid height and can change which factor rows are visible.
            EnableGUI();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void dgvProductionTariffs_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            int i = e.RowIndex;
            // Date cells may be edited only when the validity is not tied to the commissioning
            // date.
            bool isEditable = !ModelClass.Instance.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum;
            switch (e.ColumnIndex)
            {
                case 1:
                    if (isEditable)
                    {
                        // Reassigning the current cell before BeginEdit starts editing on the
                        // clicked date cell; this is needed because EditMode is
                        // EditProgrammatically.
                        dgvProductionTariffs.CurrentCell = dgvProductionTariffs.CurrentCell;
                        dgvProductionTariffs.BeginEdit(true);
                    }
                    break;
                case 3:
                    if (i > -1)
                        GoProdDetailView(i);
                    break;
                case 4:
                    if (i > -1)
                        AddProductionTariff(i, false);
                    break;
                // No row check here, since DeleteProductionTariff ignores -1 itself; EnableGUI
                // then resizes the grid and re-evaluates the factor rows.
                case 5:
                    DeleteProductionTariff(i);
                    EnableGUI();
                    break;
                default:
                    // Clicks on the name column, the valid-to column or elsewhere just rebind the
                    // grid.
                    GridView_RecreateList(dgvProductionTariffs);
                    break;
            }
        }

        private void DataGridView1_SelectionChanged(object sender, EventArgs e)
        {
            // Clearing every selection keeps rows from being highlighted, which fits the white
            // selection back color of the columns.
            dgvProductionTariffs.ClearSelection();
        }

        private void dgvProductionTariffs_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            // Column 1 is always read, whatever cell became dirty. The cast assumes that cell
            // holds a DateTime, and the value goes to the model entry with the same row index.
            int row = dgvProductionTariffs.CurrentCell.RowIndex;
            int gültigkeitscol = 1;

            if (row > -1)
            {
                ModelClass.Instance.ProductionTariffList.ProductionTariffModels[row].InUseFrom =
                    (DateTime)dgvProductionTariffs.Rows[row].Cells[gültigkeitscol].Value;
                ErrorHandling.ErrorController.Instance.CollectErrorsAndSend();
            }
        }

        private void dgvProductionTariffs_KeyUp(object sender, KeyEventArgs e)
        {
            // Enter commits the pending date edit and rebinds, so the grid shows the model values.
            if (e.KeyData == Keys.Enter)
            {
                e.Handled = true;
                dgvProductionTariffs.CurrentCell = dgvProductionTariffs.CurrentCell;
                dgvProductionTariffs.EndEdit();
                GridView_RecreateList(dgvProductionTariffs);
            }
        }

        private void cbTariffValidityAsCommissioningDate_CheckedChanged(object sender, EventArgs e)
        {
            // The model flag is updated first because UpdateTariffGueltigkeit reads it from the
            // model, not from the checkbox.
            ModelClass.Instance.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum = cbTariffValidityAsCommissioningDate.Checked;
            UpdateTariffGueltigkeit();
            DisableDateCell();
        }

        private void dgvProductionTariffs_CellMouseEnter(object sender, DataGridViewCellEventArgs e)
        {
            // Header cells and the row header area always get the default cursor, and no tooltip
            // is set there.
            if (e.ColumnIndex < 0 || e.RowIndex < 0)
            {
                dgvProductionTariffs.Cursor = Cursors.Default;
                return;
            }
            if (e.ColumnIndex == 1 || e.ColumnIndex == 2)
            {
                var c = dgvProductionTariffs.Rows[e.RowIndex].Cells[e.ColumnIndex];

                // The tooltip on the date cells explains the tie to the commissioning date;
                // otherwise it is cleared.
                if (ModelClass.Instance.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum)
                    c.ToolTipText = Properties.Resources.RS_TarifgueltifgeitTooltip + Properties.Resources.RS_TarifgueltigkeitLabel;
                else
                    c.ToolTipText = String.Empty;
            }
            // Collection indices 3 to 5 are the Info, Edit and Delete image columns, which act
            // like buttons, so they get the hand cursor.
            switch (e.ColumnIndex)
            {
                case 3:
                case 4:
                case 5:
                    dgvProductionTariffs.Cursor = Cursors.Hand;
                    break;
                default:
                    dgvProductionTariffs.Cursor = Cursors.Default;
                    break;
            }
        }

        /// <summary>
        /// Builds the control tree. Table rows: economy input 1, solar price 2, validity checkbox
        /// 3, production tariffs 4, the three rate rows 5 to 7, demand tariff 9 and price increase
        /// 10. It wires each editor's ValueChanged to the write-back handlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucEconomy));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panelDemandTariff = new System.Windows.Forms.Panel();
            this.pictureBoxDemandTariffInfo = new System.Windows.Forms.PictureBox();
            this.labelDemandTariffName = new System.Windows.Forms.Label();
            this.labelDemandTariff = new System.Windows.Forms.Label();
            this.labelSolarPowerPrice = new System.Windows.Forms.Label();
            this.buttonEconomyInput = new System.Windows.Forms.Button();
            this.panelSolarPowerPrice = new System.Windows.Forms.Panel();
            this.labelSolarPowerPriceUnit = new System.Windows.Forms.Label();
            this.UrStromMarktPreis = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelEconomyInput = new System.Windows.Forms.Label();
            this.panelProductionTariffs = new System.Windows.Forms.Panel();
            this.dgvProductionTariffs = new System.Windows.Forms.DataGridView();
            this.columnTariffName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.columnValidFrom = new Infragistics.Win.UltraDataGridView.UltraDateTimeEditorColumn(this.components);
            this.columnValidTo = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.labelStromPreisErhoehung = new System.Windows.Forms.Label();
            this.panelStromPreisErhoehung = new System.Windows.Forms.Panel();
            this.labelStromPreisErhoehungUnit = new System.Windows.Forms.Label();
            this.ueStromPreisErhoehung = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelEinspeiseverguetung = new System.Windows.Forms.Label();
            this.labelEigenverbrauchsverguetung = new System.Windows.Forms.Label();
            this.labelGrundverguetung = new System.Windows.Forms.Label();
            this.panelEinspeiseverguetung = new System.Windows.Forms.Panel();
            this.labelEinspeiseverguetungUnit = new System.Windows.Forms.Label();
            this.ueEinspeiseverguetung = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.panelEigenverbrauchsverguetung = new System.Windows.Forms.Panel();
            this.labelEigenverbrauchsverguetungUnit = new System.Windows.Forms.Label();
            this.ueEigenverbrauchsverguetung = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.panelGrundverguetung = new System.Windows.Forms.Panel();
            this.labelGrundverguetungUnit = new System.Windows.Forms.Label();
            this.ueGrundverguetung = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.panelAddTariff = new System.Windows.Forms.Panel();
            this.buttonAddTariff = new System.Windows.Forms.Button();
            this.labelFeedInTariffs = new System.Windows.Forms.Label();
            this.panelSelectDemandTariff = new System.Windows.Forms.Panel();
            this.buttonSelectDemandTariff = new System.Windows.Forms.Button();
            this.panelTariffValidity = new System.Windows.Forms.Panel();
            this.cbTariffValidityAsCommissioningDate = new System.Windows.Forms.CheckBox();
            this.tableLayoutPanel.SuspendLayout();
            this.panelDemandTariff.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxDemandTariffInfo)).BeginInit();
            this.panelSolarPowerPrice.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.UrStromMarktPreis)).BeginInit();
            this.panelProductionTariffs.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvProductionTariffs)).BeginInit();
            this.panelStromPreisErhoehung.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ueStromPreisErhoehung)).BeginInit();
            this.panelEinspeiseverguetung.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ueEinspeiseverguetung)).BeginInit();
            this.panelEigenverbrauchsverguetung.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ueEigenverbrauchsverguetung)).BeginInit();
            this.panelGrundverguetung.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ueGrundverguetung)).BeginInit();
            this.panelAddTariff.SuspendLayout();
            this.panelSelectDemandTariff.SuspendLayout();
            this.panelTariffValidity.SuspendLayout();
            this.SuspendLayout();
            // 
            // imageList
            // 
            this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList.Images.SetKeyName(0, "info.png");
            // 
            // tableLayoutPanel
            // 
            resources.ApplyResources(this.tableLayoutPanel, "tableLayoutPanel");
            this.tableLayoutPanel.BackColor = System.Drawing.Color.White;
            this.tableLayoutPanel.Controls.Add(this.panelDemandTariff, 2, 9);
            this.tableLayoutPanel.Controls.Add(this.labelDemandTariff, 1, 9);
            this.tableLayoutPanel.Controls.Add(this.labelSolarPowerPrice, 1, 2);
            this.tableLayoutPanel.Controls.Add(this.buttonEconomyInput, 2, 1);
            this.tableLayoutPanel.Controls.Add(this.panelSolarPowerPrice, 2, 2);
            this.tableLayoutPanel.Controls.Add(this.labelEconomyInput, 1, 1);
            this.tableLayoutPanel.Controls.Add(this.panelProductionTariffs, 2, 4);
            this.tableLayoutPanel.Controls.Add(this.labelStromPreisErhoehung, 1, 10);
            this.tableLayoutPanel.Controls.Add(this.panelStromPreisErhoehung, 2, 10);
            this.tableLayoutPanel.Controls.Add(this.labelEinspeiseverguetung, 1, 5);
            this.tableLayoutPanel.Controls.Add(this.labelEigenverbrauchsverguetung, 1, 6);
            this.tableLayoutPanel.Controls.Add(this.labelGrundverguetung, 1, 7);
            this.tableLayoutPanel.Controls.Add(this.panelEinspeiseverguetung, 2, 5);
            this.tableLayoutPanel.Controls.Add(this.panelEigenverbrauchsverguetung, 2, 6);
            this.tableLayoutPanel.Controls.Add(this.panelGrundverguetung, 2, 7);
            this.tableLayoutPanel.Controls.Add(this.panelAddTariff, 3, 4);
            this.tableLayoutPanel.Controls.Add(this.labelFeedInTariffs, 1, 4);
            this.tableLayoutPanel.Controls.Add(this.panelSelectDemandTariff, 3, 9);
            this.tableLayoutPanel.Controls.Add(this.panelTariffValidity, 2, 3);
            this.tableLayoutPanel.Name = "tableLayoutPanel";
            // 
            // panelDemandTariff
            // 
            this.panelDemandTariff.Controls.Add(this.pictureBoxDemandTariffInfo);
            this.panelDemandTariff.Controls.Add(this.labelDemandTariffName);
            resources.ApplyResources(this.panelDemandTariff, "panelDemandTariff");
            this.panelDemandTariff.Name = "panelDemandTariff";
            // 
            // pictureBoxDemandTariffInfo
            // 
            resources.ApplyResources(this.pictureBoxDemandTariffInfo, "pictureBoxDemandTariffInfo");
            this.pictureBoxDemandTariffInfo.Cursor = System.Windows.Forms.Cursors.Hand;
            this.pictureBoxDemandTariffInfo.Name = "pictureBoxDemandTariffInfo";
            this.pictureBoxDemandTariffInfo.TabStop = false;
            this.pictureBoxDemandTariffInfo.Click += new System.EventHandler(this.pictureBoxDemandTariffInfo_Click);
            // 
            // labelDemandTariffName
            // 
            resources.ApplyResources(this.labelDemandTariffName, "labelDemandTariffName");
            this.labelDemandTariffName.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.labelDemandTariffName.Name = "labelDemandTariffName";
            // 
            // labelDemandTariff
            // 
            resources.ApplyResources(this.labelDemandTariff, "labelDemandTariff");
            this.labelDemandTariff.Name = "labelDemandTariff";
            // 
            // labelSolarPowerPrice
            // 
            resources.ApplyResources(this.labelSolarPowerPrice, "labelSolarPowerPrice");
            this.labelSolarPowerPrice.Name = "labelSolarPowerPrice";
            // 
            // buttonEconomyInput
            // 
            resources.ApplyResources(this.buttonEconomyInput, "buttonEconomyInput");
            this.buttonEconomyInput.Name = "buttonEconomyInput";
            this.buttonEconomyInput.UseVisualStyleBackColor = true;
            this.buttonEconomyInput.Click += new System.EventHandler(this.buttonEconomyInput_Click);
            // 
            // panelSolarPowerPrice
            // 
            this.panelSolarPowerPrice.Controls.Add(this.labelSolarPowerPriceUnit);
            this.panelSolarPowerPrice.Controls.Add(this.UrStromMarktPreis);
            resources.ApplyResources(this.panelSolarPowerPrice, "panelSolarPowerPrice");
            this.panelSolarPowerPrice.Name = "panelSolarPowerPrice";
            // 
            // labelSolarPowerPriceUnit
            // 
            resources.ApplyResources(this.labelSolarPowerPriceUnit, "labelSolarPowerPriceUnit");
            this.labelSolarPowerPriceUnit.Name = "labelSolarPowerPriceUnit";
            // 
            // UrStromMarktPreis
            // 
            resources.ApplyResources(this.UrStromMarktPreis, "UrStromMarktPreis");
            this.UrStromMarktPreis.MaskInput = "nnn.nn";
            this.UrStromMarktPreis.MinValue = 0;
            this.UrStromMarktPreis.Name = "UrStromMarktPreis";
            this.UrStromMarktPreis.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.UrStromMarktPreis.ValueChanged += new System.EventHandler(this.ueStromPreis_EditorActionExecuted);
            // 
            // labelEconomyInput
            // 
            resources.ApplyResources(this.labelEconomyInput, "labelEconomyInput");
            this.labelEconomyInput.Name = "labelEconomyInput";
            // 
            // panelProductionTariffs
            // 
            this.panelProductionTariffs.Controls.Add(this.dgvProductionTariffs);
            resources.ApplyResources(this.panelProductionTariffs, "panelProductionTariffs");
            this.panelProductionTariffs.Name = "panelProductionTariffs";
            // 
            // dgvProductionTariffs
            // 
            this.dgvProductionTariffs.AllowUserToAddRows = false;
            this.dgvProductionTariffs.AllowUserToDeleteRows = false;
            this.dgvProductionTariffs.AllowUserToResizeColumns = false;
            this.dgvProductionTariffs.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            this.dgvProductionTariffs.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.dgvProductionTariffs, "dgvProductionTariffs");
            this.dgvProductionTariffs.BorderStyle = System.Windows.Forms.BorderStyle.None;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvProductionTariffs.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
            this.dgvProductionTariffs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvProductionTariffs.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.columnTariffName,
            this.columnValidFrom,
            this.columnValidTo});
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvProductionTariffs.DefaultCellStyle = dataGridViewCellStyle3;
            this.dgvProductionTariffs.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvProductionTariffs.Name = "dgvProductionTariffs";
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvProductionTariffs.RowHeadersDefaultCellStyle = dataGridViewCellStyle4;
            this.dgvProductionTariffs.RowHeadersVisible = false;
            this.dgvProductionTariffs.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dgvProductionTariffs.RowTemplate.Height = 20;
            this.dgvProductionTariffs.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvProductionTariffs_CellClick);
            this.dgvProductionTariffs.CellMouseEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvProductionTariffs_CellMouseEnter);
            this.dgvProductionTariffs.CurrentCellDirtyStateChanged += new System.EventHandler(this.dgvProductionTariffs_CurrentCellDirtyStateChanged);
            this.dgvProductionTariffs.SelectionChanged += new System.EventHandler(this.DataGridView1_SelectionChanged);
            this.dgvProductionTariffs.KeyUp += new System.Windows.Forms.KeyEventHandler(this.dgvProductionTariffs_KeyUp);
            // 
            // columnTariffName
            // 
            this.columnTariffName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            dataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.White;
            this.columnTariffName.DefaultCellStyle = dataGridViewCellStyle5;
            resources.ApplyResources(this.columnTariffName, "columnTariffName");
            this.columnTariffName.MaxInputLength = 10;
            this.columnTariffName.Name = "columnTariffName";
            this.columnTariffName.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            // 
            // columnValidFrom
            // 
            this.columnValidFrom.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.White;
            this.columnValidFrom.DefaultCellStyle = dataGridViewCellStyle6;
            this.columnValidFrom.DefaultNewRowValue = resources.GetObject("columnValidFrom.DefaultNewRowValue");
            this.columnValidFrom.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Standard;
            this.columnValidFrom.DropDownCalendarAlignment = Infragistics.Win.DropDownListAlignment.Left;
            resources.ApplyResources(this.columnValidFrom, "columnValidFrom");
            this.columnValidFrom.MaskInput = null;
            this.columnValidFrom.Name = "columnValidFrom";
            this.columnValidFrom.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.columnValidFrom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.columnValidFrom.SpinButtonAlignment = Infragistics.Win.SpinButtonDisplayStyle.None;
            // 
            // columnValidTo
            // 
            this.columnValidTo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.columnValidTo.DefaultCellStyle = dataGridViewCellStyle7;
            resources.ApplyResources(this.columnValidTo, "columnValidTo");
            this.columnValidTo.Name = "columnValidTo";
            this.columnValidTo.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // labelStromPreisErhoehung
            // 
            resources.ApplyResources(this.labelStromPreisErhoehung, "labelStromPreisErhoehung");
            this.labelStromPreisErhoehung.Name = "labelStromPreisErhoehung";
            // 
            // panelStromPreisErhoehung
            // 
            this.panelStromPreisErhoehung.Controls.Add(this.labelStromPreisErhoehungUnit);
            this.panelStromPreisErhoehung.Controls.Add(this.ueStromPreisErhoehung);
            resources.ApplyResources(this.panelStromPreisErhoehung, "panelStromPreisErhoehung");
            this.panelStromPreisErhoehung.Name = "panelStromPreisErhoehung";
            // 
            // labelStromPreisErhoehungUnit
            // 
            resources.ApplyResources(this.labelStromPreisErhoehungUnit, "labelStromPreisErhoehungUnit");
            this.labelStromPreisErhoehungUnit.Name = "labelStromPreisErhoehungUnit";
            // 
            // ueStromPreisErhoehung
            // 
            resources.ApplyResources(this.ueStromPreisErhoehung, "ueStromPreisErhoehung");
            this.ueStromPreisErhoehung.MaskInput = "-nnn.nn";
            this.ueStromPreisErhoehung.MinValue = 0;
            this.ueStromPreisErhoehung.Name = "ueStromPreisErhoehung";
            this.ueStromPreisErhoehung.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.ueStromPreisErhoehung.PromptChar = ' ';
            this.ueStromPreisErhoehung.ValueChanged += new System.EventHandler(this.ueStromPreisErhoehung_EditorActionExecuted);
            // 
            // labelEinspeiseverguetung
            // 
            resources.ApplyResources(this.labelEinspeiseverguetung, "labelEinspeiseverguetung");
            this.labelEinspeiseverguetung.Name = "labelEinspeiseverguetung";
            // 
            // labelEigenverbrauchsverguetung
            // 
            resources.ApplyResources(this.labelEigenverbrauchsverguetung, "labelEigenverbrauchsverguetung");
            this.labelEigenverbrauchsverguetung.Name = "labelEigenverbrauchsverguetung";
            // 
            // labelGrundverguetung
            // 
            resources.ApplyResources(this.labelGrundverguetung, "labelGrundverguetung");
            this.labelGrundverguetung.Name = "labelGrundverguetung";
            // 
            // panelEinspeiseverguetung
            // 
            this.panelEinspeiseverguetung.Controls.Add(this.labelEinspeiseverguetungUnit);
            this.panelEinspeiseverguetung.Controls.Add(this.ueEinspeiseverguetung);
            resources.ApplyResources(this.panelEinspeiseverguetung, "panelEinspeiseverguetung");
            this.panelEinspeiseverguetung.Name = "panelEinspeiseverguetung";
            // 
            // labelEinspeiseverguetungUnit
            // 
            resources.ApplyResources(this.labelEinspeiseverguetungUnit, "labelEinspeiseverguetungUnit");
            this.labelEinspeiseverguetungUnit.Name = "labelEinspeiseverguetungUnit";
            // 
            // ueEinspeiseverguetung
            // 
            resources.ApplyResources(this.ueEinspeiseverguetung, "ueEinspeiseverguetung");
            this.ueEinspeiseverguetung.MaskInput = "-nnn.nn";
            this.ueEinspeiseverguetung.MinValue = 0;
            this.ueEinspeiseverguetung.Name = "ueEinspeiseverguetung";
            this.ueEinspeiseverguetung.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.ueEinspeiseverguetung.PromptChar = ' ';
            this.ueEinspeiseverguetung.ValueChanged += new System.EventHandler(this.ueEinspeiseverguetung_EditorActionExecuted);
            // 
            // panelEigenverbrauchsverguetung
            // 
            this.panelEigenverbrauchsverguetung.Controls.Add(this.labelEigenverbrauchsverguetungUnit);
            this.panelEigenverbrauchsverguetung.Controls.Add(this.ueEigenverbrauchsverguetung);
            resources.ApplyResources(this.panelEigenverbrauchsverguetung, "panelEigenverbrauchsverguetung");
            this.panelEigenverbrauchsverguetung.Name = "panelEigenverbrauchsverguetung";
            // 
            // labelEigenverbrauchsverguetungUnit
            // 
            resources.ApplyResources(this.labelEigenverbrauchsverguetungUnit, "labelEigenverbrauchsverguetungUnit");
            this.labelEigenverbrauchsverguetungUnit.Name = "labelEigenverbrauchsverguetungUnit";
            // 
            // ueEigenverbrauchsverguetung
            // 
            resources.ApplyResources(this.ueEigenverbrauchsverguetung, "ueEigenverbrauchsverguetung");
            this.ueEigenverbrauchsverguetung.MaskInput = "-nnn.nn";
            this.ueEigenverbrauchsverguetung.MinValue = 0;
            this.ueEigenverbrauchsverguetung.Name = "ueEigenverbrauchsverguetung";
            this.ueEigenverbrauchsverguetung.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.ueEigenverbrauchsverguetung.PromptChar = ' ';
            this.ueEigenverbrauchsverguetung.ValueChanged += new System.EventHandler(this.ueEigenverbrauchsverguetung_EditorActionExecuted);
            // 
            // panelGrundverguetung
            // 
            this.panelGrundverguetung.Controls.Add(this.labelGrundverguetungUnit);
            this.panelGrundverguetung.Controls.Add(this.ueGrundverguetung);
            resources.ApplyResources(this.panelGrundverguetung, "panelGrundverguetung");
            this.panelGrundverguetung.Name = "panelGrundverguetung";
            // 
            // labelGrundverguetungUnit
            // 
            resources.ApplyResources(this.labelGrundverguetungUnit, "labelGrundverguetungUnit");
            this.labelGrundverguetungUnit.Name = "labelGrundverguetungUnit";
            // 
            // ueGrundverguetung
            // 
            resources.ApplyResources(this.ueGrundverguetung, "ueGrundverguetung");
            this.ueGrundverguetung.MaskInput = "-nnn.nn";
            this.ueGrundverguetung.MinValue = 0;
            this.ueGrundverguetung.Name = "ueGrundverguetung";
            this.ueGrundverguetung.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.ueGrundverguetung.PromptChar = ' ';
            this.ueGrundverguetung.ValueChanged += new System.EventHandler(this.ueGrundverguetung_EditorActionExecuted);
            // 
            // panelAddTariff
            // 
            this.panelAddTariff.Controls.Add(this.buttonAddTariff);
            resources.ApplyResources(this.panelAddTariff, "panelAddTariff");
            this.panelAddTariff.Name = "panelAddTariff";
            // 
            // buttonAddTariff
            // 
            resources.ApplyResources(this.buttonAddTariff, "buttonAddTariff");
            this.buttonAddTariff.Name = "buttonAddTariff";
            this.buttonAddTariff.TabStop = false;
            this.buttonAddTariff.UseVisualStyleBackColor = true;
            this.buttonAddTariff.Click += new System.EventHandler(this.buttonAddTariff_Click);
            // 
            // labelFeedInTariffs
            // 
            resources.ApplyResources(this.labelFeedInTariffs, "labelFeedInTariffs");
            this.labelFeedInTariffs.Name = "labelFeedInTariffs";
            // 
            // panelSelectDemandTariff
            // 
            this.panelSelectDemandTariff.Controls.Add(this.buttonSelectDemandTariff);
            resources.ApplyResources(this.panelSelectDemandTariff, "panelSelectDemandTariff");
            this.panelSelectDemandTariff.Name = "panelSelectDemandTariff";
            // 
            // buttonSelectDemandTariff
            // 
            resources.ApplyResources(this.buttonSelectDemandTariff, "buttonSelectDemandTariff");
            this.buttonSelectDemandTariff.Name = "buttonSelectDemandTariff";
            this.buttonSelectDemandTariff.UseVisualStyleBackColor = true;
            this.buttonSelectDemandTariff.Click += new System.EventHandler(this.buttonSelectDemandTariff_Click);
            // 
            // panelTariffValidity
            // 
            this.panelTariffValidity.Controls.Add(this.cbTariffValidityAsCommissioningDate);
            resources.ApplyResources(this.panelTariffValidity, "panelTariffValidity");
            this.panelTariffValidity.Name = "panelTariffValidity";
            // 
            // cbTariffValidityAsCommissioningDate
            // 
            resources.ApplyResources(this.cbTariffValidityAsCommissioningDate, "cbTariffValidityAsCommissioningDate");
            this.cbTariffValidityAsCommissioningDate.Name = "cbTariffValidityAsCommissioningDate";
            this.cbTariffValidityAsCommissioningDate.UseVisualStyleBackColor = true;
            this.cbTariffValidityAsCommissioningDate.CheckedChanged += new System.EventHandler(this.cbTariffValidityAsCommissioningDate_CheckedChanged);
            // 
            // ucEconomy
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.tableLayoutPanel);
            this.Name = "ucEconomy";
            this.Tag = "Economy";
            this.Load += new System.EventHandler(this.ucEconomy_Load);
            this.tableLayoutPanel.ResumeLayout(false);
            this.tableLayoutPanel.PerformLayout();
            this.panelDemandTariff.ResumeLayout(false);
            this.panelDemandTariff.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxDemandTariffInfo)).EndInit();
            this.panelSolarPowerPrice.ResumeLayout(false);
            this.panelSolarPowerPrice.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.UrStromMarktPreis)).EndInit();
            this.panelProductionTariffs.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvProductionTariffs)).EndInit();
            this.panelStromPreisErhoehung.ResumeLayout(false);
            this.panelStromPreisErhoehung.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ueStromPreisErhoehung)).EndInit();
            this.panelEinspeiseverguetung.ResumeLayout(false);
            this.panelEinspeiseverguetung.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ueEinspeiseverguetung)).EndInit();
            this.panelEigenverbrauchsverguetung.ResumeLayout(false);
            this.panelEigenverbrauchsverguetung.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ueEigenverbrauchsverguetung)).EndInit();
            this.panelGrundverguetung.ResumeLayout(false);
            this.panelGrundverguetung.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ueGrundverguetung)).EndInit();
            this.panelAddTariff.ResumeLayout(false);
            this.panelSelectDemandTariff.ResumeLayout(false);
            this.panelTariffValidity.ResumeLayout(false);
            this.panelTariffValidity.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
