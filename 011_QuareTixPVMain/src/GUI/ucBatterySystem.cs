/*
 * Loads the shared battery system model into an editing page, lets the user change it, and writes
 * it back to the database. LoadPage runs InitializeLayout first, which sets moBattSys and builds
 * the database fast-selection control, and then InitData, which fills every control from the
 * model. The editor and combo-box handlers write user input into the model, keep the charge and
 * discharge limits at or above nominal power, recompute the derived labels and re-evaluate the
 * save buttons. While controls are being filled programmatically, mbBindingDisabled makes those
 * handlers return early. Save and save-as write the model through its own DB methods, then reload
 * the selection list and refill the page.
 */
using System;
using System.Linq;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;

using QuareTix.Common;
using QuareTix.Common.Forms;

using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;

using ErrorHandling = QuareTix.PV.Main.ErrorHandling;
using DB = QuareTix.PV.Main.DB;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.Main.GUI.UserControls;
using QuareTix.PV.Main.WorkflowManager;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.Main.GUI
{
    public partial class ucBatterySystem : Page
    {
        #region Fields (7) 

        /// <summary>
        /// The battery system taken from ModelClass.Instance in InitializeLayout; every handler
        /// reads or writes this same object.
        /// </summary>
        private BatterySystemModel moBattSys;
        /// <summary>
        /// Set to true while code fills controls, so ValueChanged and TextChanged handlers return
        /// early instead of writing programmatic values back into the model.
        /// </summary>
        private bool mbBindingDisabled = false;

        /// <summary>
        /// Null until InitDbFastSelection runs; EnableSaveButton checks for that and does nothing
        /// until then.
        /// </summary>
        private DB.DbFastSelectionPresenter moFastSelection;
        /// <summary>
        /// The first child that the loader places in flowLayPnlDbFastSelection; its two combo boxes
        /// hold the company name and the system name.
        /// </summary>
        private UserControlDbFastSelection moFastSelCtrl;

        #endregion Fields 

        #region Constructor / LoadMethods

        /// <summary>
        /// Only the designer controls are built here; the model and database wiring wait until
        /// LoadPage.
        /// </summary>
        public ucBatterySystem(string caption)
            : base(caption)
        {
            // init components
            InitializeComponent();
        }

        /// <summary>
        /// InitializeLayout must run before InitData because it assigns moBattSys and
        /// moFastSelCtrl, which InitData reads; the resize call then applies row heights and column
        /// widths once for the current size.
        /// </summary>
        public override void LoadPage()
        {
            InitializeLayout();          
            InitData();
            this.ucBatterySystems_Resize(null, null);
        }

        private void InitializeLayout()
        {
            // Any handler fired while base.LoadPage runs or bindings are attached returns early
            // because of this flag.
            mbBindingDisabled = true;

            base.LoadPage();

            // The model must be assigned before InitDbFastSelection, which reads its SystemId.
            moBattSys = ModelClass.Instance.BatterySystem;
            InitDbFastSelection();
            InitializeDataBinding();

            this.picBtnEditBatterie.Image = Images.batterie;
            this.lblBatSummaryHeader.ForeColor = GuiConfig.Instance.HeadersAndDiagram;
            this.lblBatSummary.ForeColor = GuiConfig.Instance.HeadersAndDiagram;
            this.lablBatEnergyHeader.ForeColor = GuiConfig.Instance.HeadersAndDiagram;
            this.lblBatEnergyVal.ForeColor = GuiConfig.Instance.HeadersAndDiagram;


            this.lblBatSummaryHeader.Text = Properties.Resources.RS_BatterieZuTagesverbrauch;
            this.lablBatEnergyHeader.Text = Properties.Resources.RS_Nutzbare_Batterieenergie;
            linkDoWirkungsgradFormular.Text = Properties.Resources.RS_Wirkungsgrad_Batteriewechselrichter;

            this.lblMinSOC.Text = Properties.Resources.RS_MinSOC;
            this.lblMaxSOC.Text = Properties.Resources.RS_MaxSOC;

            mbBindingDisabled = false;
        }

        private void InitData()
        {
            // The flag is raised again because setting combo texts and editor values below raises
            // the change handlers.
            mbBindingDisabled = true;

            // Combo texts are set from the model before the bindings are attached; with the flag
            // set, the TextChanged events do not reach OnFastDBSelectionChange's model writes.
            moFastSelCtrl.comboBoxCompany.Text = moBattSys.CompanyName.Value;
            moFastSelCtrl.comboBoxModel.Text = moBattSys.SystemName.Value;

            // DataBinding
            SetOrResetDataBinding(moFastSelCtrl.comboBoxCompany, new Binding("Text", moBattSys.CompanyName, "Value"));
            SetOrResetDataBinding(moFastSelCtrl.comboBoxModel, new Binding("Text", moBattSys.SystemName, "Value"));

            // Binding SOCMin SOCMax seperat gemacht
            lblMinSOCValue.Text = moBattSys.SocMin.ValueAndUnit;
            // These SOC labels are plain text with no binding, so they change only when InitData
            // runs again, for example after the charge strategy dialog.
            lblMaxSOCValue.Text = moBattSys.SocBoostEnd.ValueAndUnit;

            // Editors are also set directly from ValueGui, so they show current values even right
            // after a new record is loaded.
            udeNominalPowerBayteryWR.Value = moBattSys.NominalPower.ValueGui;
            udeMaxCharge.Value = moBattSys.MaxCharge.ValueGui;
            udeMaxDischarge.Value = moBattSys.MaxDischarge.ValueGui;
            udeBatteryVoltage.Value = moBattSys.BatteryVoltage.ValueGui;
            udeParallelBatteryCount.Value = moBattSys.NumberOfBatteriesParallel.ValueGui;

            // Derived labels and save button state are computed from the model values just
            // written.
            RefreshTechInfo();
            FillBattSpecLabels();
            EnableSaveButton();

            mbBindingDisabled = false;
        }

        #endregion Constructor / LoadMethods

        #region UI Methods (18)

        private void InitDbFastSelection()
        {     
            // Clearing first leaves exactly one child after the loader runs, which the Controls[0]
            // cast below relies on.
            flowLayPnlDbFastSelection.Controls.Clear();

            DB.PVDBViewLoader db = new DB.PVDBViewLoader();
            // An empty SystemId falls back to the default battery system id, so a fresh model
            // still preselects an entry.
            Guid id = moBattSys.SystemId != Guid.Empty ? moBattSys.SystemId : DBQuareTixDefaults.BatSystem;
            // SetProdDataBySystemId is passed as the handler that receives a
            // Products_PVBatterieSystem record; it ignores null.
            moFastSelection = db.FastSelectionBatSystems(
                    flowLayPnlDbFastSelection,
                    id, // id for BatSystem
                    this.SetProdDataBySystemId);
            // The cast assumes the loader added a UserControlDbFastSelection as the first child.
            moFastSelCtrl = (UserControlDbFastSelection)flowLayPnlDbFastSelection.Controls[0];
            // Both combos send every text edit to OnFastDBSelectionChange, which copies the names
            // into the model and updates the buttons.
            moFastSelCtrl.comboBoxCompany.TextChanged += new EventHandler(OnFastDBSelectionChange);
            moFastSelCtrl.comboBoxModel.TextChanged += new EventHandler(OnFastDBSelectionChange);
        }

        private void InitializeDataBinding()
        {         
            // Caption labels are bound to the ValueAndUnit text and the editors to ValueGui; this
            // method runs again from SetProdDataBySystemId after a record is loaded.
            SetOrResetDataBinding(lblNominalPowerBayteryWR, new Binding("Text", moBattSys.NominalPower, "ValueAndUnit"));
            SetOrResetDataBinding(lblMaxCharge, new Binding("Text", moBattSys.MaxCharge, "ValueAndUnit"));
            SetOrResetDataBinding(lblMaxDischarge, new Binding("Text", moBattSys.MaxDischarge, "ValueAndUnit"));
            SetOrResetDataBinding(lblBatteryVoltage, new Binding("Text", moBattSys.BatteryVoltage, "ValueAndUnit"));
            SetOrResetDataBinding(lblParallelBatteryCount, new Binding("Text", moBattSys.NumberOfBatteriesParallel, "ValueAndUnit"));

            SetOrResetDataBinding(udeNominalPowerBayteryWR, new Binding("Value", moBattSys.NominalPower, "ValueGui"));
            SetOrResetDataBinding(udeMaxCharge, new Binding("Value", moBattSys.MaxCharge, "ValueGui"));
            SetOrResetDataBinding(udeMaxDischarge, new Binding("Value", moBattSys.MaxDischarge, "ValueGui"));
            SetOrResetDataBinding(udeBatteryVoltage, new Binding("Value", moBattSys.BatteryVoltage, "ValueGui"));
            SetOrResetDataBinding(udeParallelBatteryCount, new Binding("Value", moBattSys.NumberOfBatteriesParallel, "ValueGui"));

            SetOrResetDataBinding(udeNominalPowerBayteryWR, new Binding("Value", moBattSys.NominalPower, "ValueGui"));
            SetOrResetDataBinding(udeMaxCharge, new Binding("Value", moBattSys.MaxCharge, "ValueGui"));
            SetOrResetDataBinding(udeMaxDischarge, new Binding("Value", moBattSys.MaxDischarge, "ValueGui"));
            SetOrResetDataBinding(udeBatteryVoltage, new Binding("Value", moBattSys.BatteryVoltage, "ValueGui"));
            SetOrResetDataBinding(udeParallelBatteryCount, new Binding("Value", moBattSys.NumberOfBatteriesParallel, "ValueGui"));
        }

        /// <summary>
        /// Example: the user types a new model name under an existing company, so DatasetExistsInDB
        /// returns false and both combos are non-empty; Save is enabled and Save As is disabled.
        /// </summary>
        private void EnableSaveButton()
        {      
            // Returns without touching the buttons if called before InitDbFastSelection.
            if (this.moFastSelection == null)
                return;

            // The lookup uses the model's names, which OnFastDBSelectionChange keeps equal to the
            // combo texts.
            bool dsExists = this.moFastSelection.DatasetExistsInDB(moBattSys.CompanyName.Value, moBattSys.SystemName.Value);
                   
            btnSaveAs.Text = Properties.Resources.RS_SpeichernUnter;
            if (dsExists)
            {
                // A user-defined record can be updated in place or copied; a non-user-defined one
                // can only be copied.
                if (this.moBattSys.IsUserDefined)
                {
                    btnSave.Text = Properties.Resources.RS_ÄnderungenSpeichern;
                    btnSave.Enabled = true;
                    btnSaveAs.Enabled = true;
                }
                else
                {
                    if (moFastSelCtrl.comboBoxCompany.Text.Equals(String.Empty) || moFastSelCtrl.comboBoxModel.Text.Equals(String.Empty))
                    {
                        btnSave.Enabled = false;
                        btnSaveAs.Enabled = false;
                    }
                    else
                    {
                        // Änderungen möglich aber nicht für ein default Batteriesystem abspeicherbar
                        btnSave.Enabled = false;
                        btnSaveAs.Enabled = true;
                    }
                }
            }
            else
            {
                // kein Modell zum aktualisieren zusehen
                if (moFastSelCtrl.comboBoxCompany.Text.Equals(String.Empty) || moFastSelCtrl.comboBoxModel.Text.Equals(String.Empty))
                {
                    btnSave.Enabled = false;
                    btnSaveAs.Enabled = false;
                }
                else
                {
                    btnSave.Text = Properties.Resources.RS_Speichern;
                    btnSave.Enabled = true; // es besteht die Möglichkeit eine neue DB anzulegen
                    btnSaveAs.Enabled = false; // da zuerst gespeichert werden muss damit ein neuer Eintrag einen Namen bekommt
                }
            }

        }

        /// <summary>
        /// With one or more batteries in series, the description reads "count voltage - voltage
        /// text" and the energy and daily consumption share are formatted; otherwise all three
        /// labels show RS_NoInput.
        /// </summary>
        private void RefreshTechInfo()
        {
            lblCx.Text = moBattSys.C10;
            if (moBattSys.NumberOfBatteriesInSeries > 0)
            {
                lblBatDescription.Text = string.Format("{0} {1} - {2}",
                    moBattSys.NumberOfBatteriesInSeries,
                    moBattSys.BatteryVoltage.ValueAndUnit,
                    moBattSys.Battery.BatteryVoltageText);
                lblBatEnergyVal.Text = string.Format(Properties.Resources.RS_xxx,moBattSys.BatteryEnergie);

                // The daily average from the global consumption data is passed to
                // DimensionierungProzentVerbrauch to get the summary percentage.
                double tagesverbrauch = ModelClass.Instance.VerbrauchData.Verbrauch.TagesDurchschnitt;
                lblBatSummary.Text = string.Format(Properties.Resources.RS_BahSummaryVal, moBattSys.DimensionierungProzentVerbrauch(tagesverbrauch));
            }
            else
            {
                lblBatDescription.Text = Properties.Resources.RS_NoInput;
                lblBatEnergyVal.Text = Properties.Resources.RS_NoInput;
                lblBatSummary.Text = Properties.Resources.RS_NoInput;
            }

            // Runs in both branches, so the error list and status bar follow every model change
            // that reaches this method.
            QuareTix.PV.Main.ErrorHandling.ErrorController.Instance.CollectErrorsAndSend();
            StatusInterface.UpdateStatus();
        }

        private void FillBattSpecLabels()
        {
            // Both texts are built from moBattSys.Battery, so they change only when this method
            // runs again, for example after the datasheet selection.
            lblBatType.Text = Properties.Resources.RS_Typ + ": " + moBattSys.Battery.BatteryType.Name;
            lblBatVoltage.Text = Properties.Resources.RS_Nennspannung + ": " + moBattSys.Battery.BatteryVoltageText;
        }

        private void AddCompany()
        {
            DB.PVDBViewLoader db = new DB.PVDBViewLoader();
            // The returned id is stored as CompanyId, which HandleDataChangedForRefresh later uses
            // to reselect the saved entry.
            moBattSys.CompanyId = db.AddCompany(this.moBattSys.CompanyName.Value);
        }

        /// <summary>
        /// Every row of both the battery table and the parameter table gets the same height smal.
        /// </summary>
        private void ChangeRowTableLayoutDatenblattAndConnection(int smal, int big)
        {
            foreach (RowStyle rowStyle in tableLayoutDatenblattAndConnection.RowStyles)
            {
                rowStyle.Height = smal;
            }

            foreach (RowStyle rowStyle in tableLayoutParameters.RowStyles)
            {
                rowStyle.Height = smal;
            }
        }

        private void SetProdDataBySystemId(QuareTix.PV.Contracts.Model.Products_PVBatterieSystem prodData)
        {
            if (prodData == null)
            {
                // there was problem to load dataset from DB.
                // Model already contains valid data
                return;
            }

            // set model values
            moBattSys.SetValueFromDb(prodData);

            // update user interface
            EnableSaveButton();
            // Bindings are attached again and then InitData refills every control; InitData calls
            // EnableSaveButton again after the fields are set.
            InitializeDataBinding();
            InitData();
        }

        /// <summary>
        /// Reloads the database list, reselects by CompanyId and SystemId so the combos show the
        /// saved record, and then refills the page.
        /// </summary>
        private void HandleDataChangedForRefresh()
        {
            moFastSelection.RefreshDatabase();
            moFastSelection.ChangeSelectedProductId(moBattSys.CompanyId, moBattSys.SystemId);
            InitData();
        }
 
        #endregion UI Methods

        #region UI Events (18)

        private void btnOpenBatteryDatasheet_Click(object sender, EventArgs e)
        {
            // Only the current battery type id is searched; the loader may set
            // searchTableForBestMatch through ref, and when it is true the first returned entry
            // becomes the battery type. First throws if that list is empty.
            List<Guid> batTypeList = new List<Guid>() { moBattSys.BatteryType.ID };
            bool searchTableForBestMatch = false;

            DB.PVDBViewLoader db = new DB.PVDBViewLoader();
            List<BatterieDb2Calc> datasheet = db.LoadBatterieView(false, batTypeList, ref searchTableForBestMatch, new BatterySystemControler().GetBatterieFilter(true, moBattSys));
            if (searchTableForBestMatch)
                moBattSys.BatteryType = datasheet.First();

            FillBattSpecLabels();
            RefreshTechInfo();
        }

        private void btnShowBatteryDetails_Click(object sender, EventArgs e)
        {
            // get complete information and show in subform
            DB.PVDBViewLoader db = new DB.PVDBViewLoader();
            // No labels are refreshed afterwards because the model is not changed here.
            db.LoadBatterieEditViewInfo(moBattSys.BatteryType);
        }

        private void linkDoWirkungsgradFormular_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The dialog works on the model's EfficiencyPoints; afterwards only the save button
            // state is updated.
            FormWirkungsgradBatterieWr batWR = new FormWirkungsgradBatterieWr(moBattSys.EfficiencyPoints);
            batWR.ShowDialog();
            EnableSaveButton();
        }

        private void udeBatteryVoltage_ValueChanged(object sender, EventArgs e)
        {
            if (mbBindingDisabled)
                return;

            moBattSys.BatteryVoltage.ValueGui = udeBatteryVoltage.Value.ToDouble();
            RefreshTechInfo();
        }

        private void udeParallelBatteryCount_ValueChanged(object sender, EventArgs e)
        {
            if (mbBindingDisabled)                
                return;

            moBattSys.NumberOfBatteriesParallel.ValueGui = udeParallelBatteryCount.Value.ToDouble();

            RefreshTechInfo();
            EnableSaveButton();
        }

        private void udeMaxCharge_ValueChanged(object sender, EventArgs e)
        {
            if (mbBindingDisabled)
                return;

            moBattSys.MaxCharge.ValueGui = udeMaxCharge.Value.ToDouble();

             // Keeps MaxCharge at or above NominalPower: with nominal 5 and an entry of 3,
             // MaxCharge is set back to 5 and the editor shows it.
             if (moBattSys.NominalPower.Value > moBattSys.MaxCharge.Value)
            {
                moBattSys.MaxCharge.Value = moBattSys.NominalPower.Value;
                udeMaxCharge.Value = moBattSys.MaxCharge.ValueGui;
            }

            RefreshTechInfo(); 
            EnableSaveButton();
        }

        private void udeMaxDischarge_ValueChanged(object sender, EventArgs e)
        {
            if (mbBindingDisabled)
                return;

            moBattSys.MaxDischarge.ValueGui = udeMaxDischarge.Value.ToDouble();

            // The same floor is applied to discharge: it can never stay below the nominal power.
            if (moBattSys.NominalPower.Value > moBattSys.MaxDischarge.Value)
            {
                moBattSys.MaxDischarge.Value = moBattSys.NominalPower.Value;
                udeMaxDischarge.Value = moBattSys.MaxDischarge.ValueGui;
            }

            RefreshTechInfo();
            EnableSaveButton();
        }

        private void udeNominalPowerBayteryWR_ValueChanged(object sender, EventArgs e)
        {
            if (mbBindingDisabled)
                return;

            moBattSys.NominalPower.ValueGui = udeNominalPowerBayteryWR.Value.ToDouble();
            
            // Raising nominal power pulls both limits up: with nominal 8, charge 6 and discharge
            // 10, charge becomes 8 and discharge stays 10.
            if (moBattSys.NominalPower.Value > moBattSys.MaxCharge.Value)
            {
                moBattSys.MaxCharge.Value = moBattSys.NominalPower.Value;
                udeMaxCharge.Value = moBattSys.MaxCharge.ValueGui;
            }

            if (moBattSys.NominalPower.Value > moBattSys.MaxDischarge.Value)
            {
                moBattSys.MaxDischarge.Value = moBattSys.NominalPower.Value;
                udeMaxDischarge.Value = moBattSys.MaxDischarge.ValueGui;
            }            

            RefreshTechInfo();
            EnableSaveButton();
        }

        private void linkChargeStrategyParameters_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            var dlg = new FormLadestrategieBatterie(moBattSys);
            dlg.ShowDialog();
            // The dialog edits the model, so InitData rereads the SOC labels and the editors
            // afterwards.
            InitData();
        }

        private void ucBatterySystems_Resize(object sender, EventArgs e)
        {
            // Skips the resize while the layout is not built yet; LoadPage calls this method with
            // null arguments.
            if (!this.CanResize || this.tableLayoutMain == null)
                return;

            // The tables switch to 28-pixel rows when the table is under 525 pixels high; for
            // example, a height of 500 gives 28, and 600 gives 40.
            if (tableLayoutMain.Height < 525)
                ChangeRowTableLayoutDatenblattAndConnection(28, 100);
            else
                ChangeRowTableLayoutDatenblattAndConnection(40, 125);

            // The first fast-selection column takes the parameter table's second-column percentage
            // so the combos line up with the editors; with 35, the columns become 35, 65 and 0.
            moFastSelCtrl.tableLayoutPanelDbFastSelection.ColumnStyles[0].SizeType = SizeType.Percent;
            moFastSelCtrl.tableLayoutPanelDbFastSelection.ColumnStyles[0].Width = tableLayoutParameters.ColumnStyles[1].Width;
            moFastSelCtrl.tableLayoutPanelDbFastSelection.ColumnStyles[2].Width = 0;
            moFastSelCtrl.tableLayoutPanelDbFastSelection.ColumnStyles[1].SizeType = SizeType.Percent;
            moFastSelCtrl.tableLayoutPanelDbFastSelection.ColumnStyles[1].Width = 100 - tableLayoutParameters.ColumnStyles[1].Width;

            // Button Position
            btnSave.Top = moFastSelCtrl.comboBoxModel.Top - 5;
            // Save As sits directly below Save with a 5-pixel gap.
            btnSaveAs.Top = btnSave.Top + btnSave.Height + 5;
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            // The combo texts are copied into the model before the lookup, so the lookup uses
            // exactly what is shown.
            moBattSys.CompanyName.Value = moFastSelCtrl.comboBoxCompany.Text;
            moBattSys.SystemName.Value = moFastSelCtrl.comboBoxModel.Text;

            bool dsExists = this.moFastSelection.DatasetExistsInDB(moBattSys.CompanyName.Value, moBattSys.SystemName.Value);
            if (dsExists)
            {
                // save =
                // user: update
                // default: nothing to do
                if (this.moBattSys.IsUserDefined)
                {
                    this.moBattSys.SaveToDb();
                    HandleDataChangedForRefresh();

                }
            }
            else
            {
                // save as
                //in jedem Fall gefordert
                if (!this.moFastSelection.CompanyExists(moBattSys.CompanyName.Value))
                {
                    // The company is created first when it is missing, so CompanyId is set before
                    // SaveAsToDb.
                    AddCompany();
                }
                moBattSys.SaveAsToDb();
                // SystemName is taken from the combo again after SaveAsToDb writes the record.
                moBattSys.SystemName.Value = moFastSelCtrl.comboBoxModel.Text;
                HandleDataChangedForRefresh();
            }          

            EnableSaveButton();
        }

        private void btnSaveAs_Click(object sender, EventArgs e)
        {
            // The name box is prefilled with the current system name; its title and prompt come
            // from the resources.
            InputboxResult result = Inputbox.ShowDlg(
                moBattSys.SystemName.Value,
                Properties.Resources.RS_Batteriesystem,
                Properties.Resources.RS_Name);

            // cancel
            if (result.DialogResult == DialogResult.Cancel)
            {
                // On cancel, the model is left unchanged and only the button state is refreshed.
                EnableSaveButton();
                return;
            }

            // save as
            moBattSys.SystemName.Value = result.Text;
            // The record is written under the entered name; unlike btnSave_Click, this handler
            // does not check whether the company exists.
            moBattSys.SaveAsToDb();
            HandleDataChangedForRefresh();
            EnableSaveButton();
        }

        public void OnFastDBSelectionChange(object sender, EventArgs e)
        {
            // Stops the programmatic combo texts set in InitData from flowing back into the model.
            if (mbBindingDisabled)
                return;

            // Both names are copied on every edit, so DatasetExistsInDB sees what the user typed.
            moBattSys.CompanyName.Value = moFastSelCtrl.comboBoxCompany.Text;
            moBattSys.SystemName.Value = moFastSelCtrl.comboBoxModel.Text;

            EnableSaveButton();
        }

        private void udeNominalPowerBayteryWR_ValidationError(object sender, ValidationErrorEventArgs e)
        {
            // Rejected input is replaced by the model's current value, keeping the editor and the
            // model equal; the two handlers below do the same.
            udeNominalPowerBayteryWR.Value = moBattSys.NominalPower.ValueGui;
        }

        private void udeMaxCharge_ValidationError(object sender, ValidationErrorEventArgs e)
        {
            udeMaxCharge.Value = moBattSys.MaxCharge.ValueGui;
        }

        private void udeMaxDischarge_ValidationError(object sender, ValidationErrorEventArgs e)
        {
            udeMaxDischarge.Value = moBattSys.MaxDischarge.ValueGui;
        }

        #endregion UI Events
    }
}
