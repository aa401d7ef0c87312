/*
 * Handles the PV module-field page: it switches, copies, creates, renames and deletes module
 * areas, chooses the module for the selected area, and sizes the module count. Each operation acts
 * on the area selected in the shared ModelClass singleton and then asks the view to refresh. The
 * fast-selection presenter comes from InitDbFastSelection, and ChangeModulArea, DeleteModulArea
 * and SetNewModule use it afterwards, so InitDbFastSelection must run first. Area operations also
 * keep inverter connections and photo-plan files in step with the area list.
 */
namespace QuareTix.PV.Main.PvField {
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Linq;
    using Calculation;
    using Common;
    using Contracts;
    using Contracts.Model;
    using DB;
    using ErrorHandling;
    using GUI;
    using IoC;
    using ProgramConfiguration;
    using Properties;
    using Simulation;

    /// <summary>
    /// Controls the PVModule view
    /// </summary>
    public class PvFieldPresenter : IPvFieldPresenter {
        /// <summary>
        /// Product ids passed to the demo dialog in SetNewModule when a module is picked.
        /// </summary>
        private Guid[] _productIds;
        /// <summary>
        /// Stays null until InitDbFastSelection runs.
        /// </summary>
        private DbFastSelectionPresenter _fastSelectionPresenter;
        private PhotoPlanPictureGenerator Filemanager { get; set; }
        private IPvFieldView View { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="PvFieldPresenter"/> class.
        /// </summary>
        public PvFieldPresenter(IPvFieldView view) {
            this._productIds = new Guid[] { 
                DBProductTypeInfo.UtilityCompanyId,
                DBProductTypeInfo.PvCompanyId,
                DBProductTypeInfo.PvCompanyId1
            };
            this.View = view;
            this.Filemanager = new PhotoPlanPictureGenerator(ConfigInfo.RoofTempPath);
        }

        /// <summary>
        /// Gets the maximum amount of modules.
        /// </summary>
        /// <value>The max anzahl module.</value>
        public int MaxAnzahlModule {
            get {
                // A feature-level limit takes precedence; otherwise the upper bound of the area's
                // direct-entry module count is used.
                return FeatureSettings.Inst.HasMaxModuleNumber
                    ? FeatureSettings.Inst.MaxModuleNumber
                    : CurrentModulArea.ModulanzahlDirekteEingabe.Max.ToInt();
            }
        }

        /// <summary>
        /// Re-read on each access, so after SelectedIdx changes it already returns the new area.
        /// </summary>
        private ModuleArea CurrentModulArea {
            get {
                return ModelClass.Instance.PVModule.ModulfeldSelected;
            }
        }

        public void ActivateWarning(Guid theModulId) {
            // With no reference module on the roof, IsWarning keeps its previous value.
            if (this.CurrentModulArea.Roof2D.ReferencePVModule == null) {
                return;
            }

            // The warning is set only for roof areas whose reference module id differs from the
            // given module id; the ids are compared as strings.
            this.CurrentModulArea.IsWarning = CurrentModulArea.IsRoof && this.CurrentModulArea.Roof2D.ReferencePVModule.ID.ToString() != theModulId.ToString();
        }

        public string AzimutHint() {
            // The azimuth is derived from the used orientation together with the hemisphere flag
            // from the meteo data.
            var idxToAzimut = CurrentModulArea.AusrichtungToAzimut(CurrentModulArea.UsedModulausrichtung, ModelClass.Instance.Meteo.GeometricData.IsNordHalbkugel);
            return string.Concat(Resources.RS_Azimut, " ", idxToAzimut, "°"); ;
        }

        public void ChangeModulArea(int newSelectionIdx, bool isHauptseite) {
            // Reselecting the current area does nothing, which avoids a needless refresh and view
            // reload.
            if (ModelClass.Instance.PVModule.SelectedIdx == newSelectionIdx) {
                return;
            }

            ModelClass.Instance.PVModule.SelectedIdx = newSelectionIdx;
            var module = ModelClass.Instance.PVModule.ModulfeldSelected.Modul;
            // Keeps the fast-selection control showing the module of the newly selected area.
            this._fastSelectionPresenter.ChangeSelectedProductId(module.Company.ID, module.ID);
            this.View.RefreshData();
            if (isHauptseite) {
                this.View.CheckIfRoofAndLoad();
            }
        }

        /// <summary>
        /// Copies the modul area.
        /// </summary>
        public void CopyModulArea() {
            var newID = ModelClass.Instance.PVModule.CopyFlaeche(this.CurrentModulArea);
            // Connections are copied from the source area's id to the new id before the selection
            // moves away from the source.
            ModelClass.Instance.InverterData.Verschaltungen.CopyVs(this.CurrentModulArea.ModulfeldId, newID);
            // Selects the last entry of Modulfelder.
            ModelClass.Instance.PVModule.SelectedIdx = ModelClass.Instance.PVModule.Modulfelder.Count - 1;
            this.View.RefreshPage();
        }

        /// <summary>
        /// Deletes the modul area.
        /// </summary>
        public void DeleteModulArea() {
            // Connections and the photo-plan folder are removed while the area is still selected,
            // because DeleteFlaeche changes which area ModulfeldSelected returns.
            ModelClass.Instance.InverterData.Verschaltungen.DeleteVs(this.CurrentModulArea.ModulfeldId);
            new PhotoPlan(this.CurrentModulArea.ModulfeldId).DeleteFolder();
            ModelClass.Instance.PVModule.DeleteFlaeche(ModelClass.Instance.PVModule.SelectedIdx);
            // This now reads the module of whatever area the model selects after deletion.
            var module = ModelClass.Instance.PVModule.ModulfeldSelected.Modul;
            this._fastSelectionPresenter.ChangeSelectedProductId(module.Company.ID, module.ID);
            this.View.RefreshPage();
        }

        public void ImportPhotoplanToRoof() {
            var photoPlanResults = new PhotoPlan(this.CurrentModulArea.ModulfeldId).Results;

            this.CurrentModulArea.Roof2D.ReferencePVModule.Neigung = photoPlanResults.ModulesTilt.ToInvString();
            this.CurrentModulArea.Roof2D.Projektdaten.AnlagenArt = "2";
            this.CurrentModulArea.Roof2D.Projektdaten.Azimut_Dach = this.CurrentModulArea.Roof2D.Projektdaten.Azimut_Dach;
            this.CurrentModulArea.Roof2D.Projektdaten.DachNeigung = photoPlanResults.ModulesTilt.ToInvString();

            // Module dimensions are divided by 1000 so the pattern update receives metres.
            var ModuleWidthInM = CurrentModulArea.Modul.Width.ToDouble() / 1000;
            var ModuleHeightInM = CurrentModulArea.Modul.Height.ToDouble() / 1000;
            this.Filemanager.UpdateModulesPattern(this.CurrentModulArea.Roof2D, ModuleHeightInM, ModuleWidthInM, photoPlanResults.Dachkoordinaten, photoPlanResults.Modulkoordinaten);
        }

        public int GeneratorMaximum() {
            // Rated size of the generator at the module limit: for example, 100 modules × 0.35 kW
            // gives 35.
            return Convert.ToInt32(this.MaxAnzahlModule * this.CurrentModulArea.Modul.NennleistungInKw());
        }

        public Bitmap GeneratePicture() {
            return this.Filemanager.GenerateHauptseitenBild(this.CurrentModulArea);
        }

        /// <summary>
        /// Gets the zeitraeume as list.
        /// </summary>
        /// <returns></returns>
        public List<string> GetZeitRaeume() {
            // Index 0 is the year, 1 to 12 the months and 13 the worst month, matching the
            // auslegungsfenster values read in ModulAnzahlAusVerbrauchBerechnen.
            var zeitraeume = new List<string> { 
                Resources.RS_Jahr, 
                Resources.RS_Jan, 
                Resources.RS_Feb, 
                Resources.RS_Mar, 
                Resources.RS_Apr, 
                Resources.RS_Mai, 
                Resources.RS_Jun, 
                Resources.RS_Jul, 
                Resources.RS_Aug, 
                Resources.RS_Sep, 
                Resources.RS_Okt, 
                Resources.RS_Nov, 
                Resources.RS_Dez, 
                Resources.RS_SchlechtesterMonat 
            };

            return zeitraeume;
        }

        /// <summary>
        /// Initializes the db fast selection.
        /// </summary>
        public void InitDbFastSelection() {
            // Clears the host's controls before the new control is loaded into it.
            this.View.FastSelctionHost.Controls.Clear();
            var dbViewLoader = new PVDBViewLoader();
            this._fastSelectionPresenter = dbViewLoader.FastSelectionPvModule(this.View.FastSelctionHost, this.CurrentModulArea.Modul, this.SetNewModule);
        }

        /// <summary>
        /// Callback passed to the fast selection and called with the chosen module. A null module
        /// is ignored.
        /// </summary>
        private void SetNewModule(Products_PVModule module) {
            if (module == null) {
                return;
            }

            // If the demo dialog returns false, the selection falls back to the default company
            // and module, and the area keeps its module.
            var change = new KsViewLoader(ProgramInfo.DomainPv)
                             .ShowDemoPvModuleDlg(module._Company.ID, this._productIds);
            if (!change) {
                this._fastSelectionPresenter.ChangeSelectedProductId(DBQuareTixDefaults.Company, DBQuareTixDefaults.PvModule);
                return;
            }

            this.CurrentModulArea.Modul = module;
            this.ActivateWarning(module.ID);

            // The chosen module is loaded from the database and registered for the save XML.
            using (var context = IoCFactory.Resolve<PvDbContext>()) {
                var service = new PvModuleService { Context = context };
                var dbModule = service.GetPvModuleFromId(module.ID);
                Serialization.Save.AddDbEntryToSaveXmlList(dbModule.ID, dbModule, context);
            }

            this.View.RefreshData();
        }

        /// <summary>
        /// News the modul area.
        /// </summary>
        public void NewModulArea() {
            // The new area's name is built by a generator with an empty path, and a connection
            // entry is created under the returned id.
            var id = ModelClass.Instance.PVModule.NewFlaeche(new PhotoPlanPictureGenerator(String.Empty).BuildModulAreaName());
            ModelClass.Instance.InverterData.Verschaltungen.New(id);
            this.View.RefreshPage();
        }

        /// <summary>
        /// Renames the modul area.
        /// </summary>
        /// <param name="newName">The new name.</param>
        /// <returns></returns>
        public string RenameModulArea(string newName) {
            var newModulAreaName = newName;

            // Files are renamed before the name property changes, because the old name is read
            // from that property.
            new PhotoPlan(this.CurrentModulArea.ModulfeldId).RenameFiles(this.CurrentModulArea.ModulflaechenName, newModulAreaName);
            this.CurrentModulArea.ModulflaechenName = newModulAreaName;

            ErrorController.Instance.CollectErrorsAndSend();

            return newModulAreaName;
        }

        /// <summary>
        /// Shows the dimensionierungsfaktor.
        /// </summary>
        public void ShowDimensionerungsfaktor() {
            using (var dlg = new FormDimensionierungsfaktor(this.View, this, this.CurrentModulArea) { Text = Resources.RS_GewuenschteGeneratorleistung }) {
                dlg.ShowDialog();
            }
        }

        /// <summary>
        /// Modul anzahls the aus verbrauch form.
        /// </summary>
        public void ModulAnzahlAusVerbrauchForm() {
            using (var dlg = new ModulAnzahlAusVerbrauchForm(this.View, this, this.CurrentModulArea) { Text = Resources.RS_PVzuVerbrauch }) {
                dlg.ShowDialog();
            }
        }       
                
        /// <summary>
        /// Berechnet die Anzahl der Module an einer Modulfläche,
        /// abhängig von dem Ziel der Solaren Deckungrate.
        /// </summary>
        /// <param name="auslegungsfenster">Eine Wert der die Jahremenge oder den schlechtesten Monat berachtet.</param>
        /// <param name="meldung">Ausgabe, wenn die maximale berechnete Anzahl die erlaubte Anzahl übersteigt.</param>
        public int ModulAnzahlAusVerbrauchBerechnen(int auslegungsfenster, out string meldung) {
            // Sizes the module count so that PV yield covers RatioPVToConsumption percent of the
            // reference demand. Without a consumption profile, the area's own consumption serves
            // as that demand for the annual case.
            meldung = null;
            var verbrauch = ModelClass.Instance.VerbrauchData.Verbrauch;
            var prod = new Consumption.Verbrauchsliste(false, 8760);
            // The simulated production is treated as the yield of a single module, so dividing by
            // it gives a module count.
            var productionList = new SimulationFrameworkController().SimulatePVOnGrid1Modul();
            prod.AddRange(productionList);
            //// Simulationsdaten/Ertrag
            var erzeuger = prod.JahreswertkWh;
            //// änderung der solaren Deckungsrate ermöglicht
            var ByRatio = !ModelClass.Instance.SystemData.HasConsumption ? this.CurrentModulArea.OwnConsumtion.Value : verbrauch.JahreswertkWh;
            if (auslegungsfenster != 0) {
                // A window of 13 uses the worst month found from production, and windows 1 to 12
                // map to month indices 0 to 11. Here the demand always comes from the monthly
                // consumption.
                var i = auslegungsfenster == 13 ? verbrauch.Monate.SchlechtesterMonat(prod.Monate) : auslegungsfenster - 1;
                erzeuger = prod.Monate[i];
                ByRatio = verbrauch.Monate[i];
            }

            // For example, a demand of 4000 kWh at a 50 % ratio with a yield of 250 kWh gives 4000
            // × 0.5 / 250 = 8 modules.
            var anzahl = Math.Round(ByRatio * (this.CurrentModulArea.RatioPVToConsumption.Value * 0.01) / erzeuger);

            // Zero or negative demand sets a message and refreshes the view, and the computed
            // value is still returned.
            if (ByRatio <= 0) {
                this.View.RefreshData();
                meldung = string.Format(Resources.RS_VerbrauchNicht0);
            }

            // When the count exceeds the limit it is clamped, and the ratio is recomputed to fit.
            // With the numbers above and a limit of 6, the ratio becomes 6 × 250 / 4000 × 100 =
            // 37.5 %. This message replaces any earlier one.
            if (anzahl > this.MaxAnzahlModule) {
                anzahl = this.MaxAnzahlModule;
                this.CurrentModulArea.RatioPVToConsumption.Value = anzahl * erzeuger / ByRatio * 100; //// korrigieren des Inputs
                meldung = string.Format(Resources.RS_SolareDeckungsrateModulanzahlBegrenzung, anzahl);
            }

            return Convert.ToInt32(anzahl);
        }

        /// <summary>
        /// Starts the roof.
        /// </summary>
        public void StartRoof() {
            // The module limit is handed to the wrapper before the roof is built.
            new PvsolWrapper().SetMaxAnzahlModule(MaxAnzahlModule); //// for dll access
            this.CurrentModulArea.Roof2D = this.Filemanager.InitialiseRoof(this.CurrentModulArea);
            this.View.CheckIfRoofAndLoad();
            // Clears any earlier module-mismatch warning once the roof has been reinitialised and
            // loaded.
            this.CurrentModulArea.IsWarning = false;
            this.View.SetInformationText();
        }
    }
}
