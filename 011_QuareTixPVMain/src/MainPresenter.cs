/*
 * Acts as the presenter behind the main window and turns menu actions (new, open, template, PV*SOL
 * import, plugin data, save, save as, save template) into changes on the shared
 * ModelClass.Instance project. Each load goes through the same order: StartUpCheckedOk, then
 * SpeichernDialog to protect unsaved changes, then a file check, then BeforeLoad to unload the
 * page, then a load method, then LoadFinished to redraw and return to the system page. Saving
 * first pushes control bindings into the model, then writes to a staging copy in the temp
 * directory's parent folder and copies it over the target. The view and the page navigation
 * delegates set by the owner are shared by all these paths.
 */
using System.Text;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Serialization;
using QuareTix.PV.Main.WorkflowManager;
using QuareTix.PV.Contracts;
using QuareTix.Common;
using QuareTix.PV.IoC;
using QuareTix.Common.Forms;
using QuareTix.PV.Extensions.Contracts;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Visual3D;
using System.IO;

namespace QuareTix.PV.Main
{
    /// <summary>
    /// Page navigation relies on the GoToSelectedItem delegate and optionally on
    /// SetPagesForProjectType, both set from outside; GoToSelectedItem is called without a null
    /// check, so it must be set before any load or favourites action.
    /// </summary>
    public class MainPresenter : IMainPresenter
    {
        private readonly IMainView m_mainView;
        /// <summary>
        /// One SerializationManager serves the file dialogs, filters and file checks of every open,
        /// import and save path.
        /// </summary>
        private SerializationManager serializationManager;
        public static bool IsCrashed { get; set; }

        /// <summary>
        /// Takes a page name; the GoTo helpers pass names from MainPagesEnum.
        /// </summary>
        public GoToPageEvent GoToSelectedItem { private get; set; }
        public ResetPagesEvent ResetPagesForTranslation { get; set; }
        public NewProjectPagesEvent SetPagesForProjectType { private get; set; }

        public MainPresenter(IMainView v)
        {
            m_mainView = v;
            serializationManager = new SerializationManager();
        }

        /// <summary>
        /// m_mainView is still null at this point, so this constructor always throws; usable
        /// instances come only from the constructor taking a view.
        /// </summary>
        public MainPresenter()
        {
            if (m_mainView == null)
            {
                throw new Exception("MainPresenter: Wrong constructor call");
            }
        }

        /// <summary>
        /// An empty fileName makes the method ask for a file with the PV*SOL import filter; a
        /// non-empty one is used as given.
        /// </summary>
        public void ImportFromPvsol(string fileName)
        {

            if (!StartUpCheckedOk())
            {
                return;
            }

            // SpeichernDialog returns true only when the user cancels, which stops the import
            // before anything is unloaded.
            if (SpeichernDialog())
                return;

            // errorCode is assigned only inside the try; if loading throws, the finally still
            // resets the cursor and the exception leaves the method before LoadFinished runs.
            int errorCode;
            try
            {
                if (fileName.Equals(string.Empty))
                {
                    fileName = serializationManager.OpenFile(serializationManager.ImportFilterPvsol);
                }

                if (!serializationManager.CanOpen(fileName))
                    return;

                SetCursorWaiting();
                BeforeLoad();
                errorCode = Load.ImportPvsolProject(fileName);
            }
            finally
            {
                SetCursorDefault();
            }

            LoadFinished();

            // Any code other than -2 marks both tariff lists as needing a selection and sends the
            // collected errors; with -2 both steps are skipped.
            if (errorCode != -2)
            {
                SetTariffError();
                ErrorController.Instance.CollectErrorsAndSend();
            }
        }

        public void SetTariffError()
        {
            // The demand tariff needs selecting only when the system data reports consumption; the
            // production tariff always does.
            ModelClass.Instance.ProductionTariffList.NeedToSelectTariff = true;
            ModelClass.Instance.DemandTariffModel.NeedToSelectTariff = ModelClass.Instance.SystemData.HasConsumption;
        }

        public void BeforeLoad()
        {
            // Unloads the current page before the model is replaced, so the page doesn't work on
            // the old project while the new one loads.
            m_mainView.UnLoadPage();
        }

        public void LoadPage(Page mainPage)
        {
            m_mainView.LoadPage(mainPage);
        }

        /// <summary>
        /// Simulates the project (the presentation page's simulation button) and fills the current page
        /// anew with the results.
        /// </summary>
        public void StartSimulation()
        {
            SetCursorWaiting();
            try
            {
                // The simulation controller gets this presenter so it can call back into it; the
                // cursor is reset in finally even if simulation throws, but RefreshView then isn't
                // reached.
                new Simulation.SimulationController { MainPresenter = this }.StartSimulation();
            }
            finally
            {
                SetCursorDefault();
            }
            RefreshView();
        }

        /// <summary>Fills the current page anew from the project (after dialogs that change it).</summary>
        public void RefreshView()
        {
            (m_mainView.M_CurrentView as Page)?.LoadPage();
        }

        /// <summary>
        /// Opens a template as a new project: FileName is cleared first and OpenFullTemplate
        /// doesn't set it again, so the next Speichern asks for a project file name instead of
        /// writing over the template.
        /// </summary>
        public void NeuMitVorlage()
        {
            if (!StartUpCheckedOk())
            {
                return;
            }

            if (SpeichernDialog())
                return;

            ModelClass.Instance.FileName = null;
            string fileName = serializationManager.OpenFile(serializationManager.TempFilter);

            if (!serializationManager.CanOpenFile(fileName))
                return;

            BeforeLoad();
            OpenFullTemplate(fileName);
            LoadFinished();
        }

        /// <summary>
        /// Unlike the open paths, no StartUpCheckedOk check is done here; only unsaved changes can
        /// stop it.
        /// </summary>
        public void NeuesProjekt()
        {
            if (SpeichernDialog())
                return;

            BeforeLoad();
            ModelClass.Instance.FileName = null;
            ModelClass.NewProject();
            LoadFinished();
        }

        /// <summary>
        /// Common end of every load: redraw the current view, let the owner adapt the page set,
        /// refresh the state used for change tracking, update the title and go to the system page.
        /// </summary>
        private void LoadFinished()
        {
            m_mainView.M_CurrentView.Invalidate();
            m_mainView.M_CurrentView.Update();
            if(SetPagesForProjectType != null)
            {
                SetPagesForProjectType();
            }
            // SaveAndDuplicate makes the same call after writing, so loads and saves reset the
            // same state.
            WorkflowController.SetTempMemBytes();
            SetMainFormText();
            GoToMainMaske();
        }

        public void OpenFixProject(String fileName)
        {
            if (!StartUpCheckedOk())
            {
                return;
            }

            if (SpeichernDialog())
                return;

            if (!serializationManager.CanOpenFile(fileName))
            {
                return;
            }

            BeforeLoad();
            OpenAndLoad(fileName);
            LoadFinished();
        }

        /// <summary>
        /// The result comes straight from KsViewLoader.ShowNotAvailableDlg for the PV domain; false
        /// makes every caller return without doing anything.
        /// </summary>
        private bool StartUpCheckedOk()
        {
            bool startUpCheckedOk = true;
            KsViewLoader ksViewLoader = new KsViewLoader(ProgramConfiguration.ProgramInfo.DomainPv);
            startUpCheckedOk = ksViewLoader.ShowNotAvailableDlg();
            return startUpCheckedOk;
        }

        public void OpenProject()
        {
            if (!StartUpCheckedOk())
            {
                return;
            }

            if (SpeichernDialog())
                return;

            // The filter accepts projects and templates; a template opened here gets its own path
            // as FileName through OpenAndLoad.
            string fileName = serializationManager.OpenFile(serializationManager.ProjOrTempFilter);

            if (!serializationManager.CanOpenFile(fileName))
                return;

            BeforeLoad();
            OpenAndLoad(fileName);
            LoadFinished();
        }

        public void NewProject()
        {
            NeuesProjekt();
        }

        public void OpenTemplateDialog()
        {
            if (!StartUpCheckedOk())
            {
                return;
            }

            if (SpeichernDialog())
                return;

            // Like OpenProject but limited to templates; OpenAndLoad records the template path as
            // FileName, and Speichern later drops a name ending in .vlttemp so the template itself
            // isn't overwritten.
            string fileName = serializationManager.OpenFile(serializationManager.TempFilter);

            if (!serializationManager.CanOpenFile(fileName))
                return;

            BeforeLoad();
            OpenAndLoad(fileName);
            LoadFinished();
        }

        public void Register()
        {
            FormInfo info = new FormInfo();
            // The meaning of the first InfoPresenter argument isn't shown here; the title is
            // refreshed afterwards because the dialog can change what it shows.
            info.SetPresenter(new InfoPresenter(2, info));
            info.ShowDialog();
            SetMainFormText();
        }

        /// <summary>
        /// Loads the project file named in the plugin data and then writes the plugin values over
        /// it; no StartUpCheckedOk or unsaved-changes prompt happens on this path.
        /// </summary>
        public void SetDataFromPlugin(PluginProjectDataModel pluginProjectDataModel)
        {
            if (!File.Exists(pluginProjectDataModel.ProjectFileName))
            {
                return;
            }
            
            // Returns silently when the file is missing or LoadFile rejects it, leaving the
            // current project untouched.
            if (!LoadFile.TestIfCanLoad(pluginProjectDataModel.ProjectFileName))
                return;

            OpenAndLoad(pluginProjectDataModel.ProjectFileName);
            LoadFinished();

            // Editable Data
            Adresse clientAdress = ModelClass.Instance.ProjectData.KundenAdresse;
            Adresse systemAdress = ModelClass.Instance.ProjectData.AnlagenStandort;
            CustomerData customerDetails = ModelClass.Instance.ProjectData.CustomerDetails;
            MeteoModel meteo = ModelClass.Instance.Meteo;
            ProjectdataModel projectData = ModelClass.Instance.ProjectData;
            // The loaded project needs at least one module area and one inverter connection group
            // with one entry, otherwise these lookups throw; only the first of each is changed.
            ModuleArea module = ModelClass.Instance.PVModule.Modulfelder[0];
            WrObj inverterEntry = ModelClass.Instance.InverterData.Verschaltungen.ElementAt(0).ElementAt(0);

            clientAdress.City.Value = pluginProjectDataModel.ClientAdressCity;
            clientAdress.ZIPCode.Value = pluginProjectDataModel.ClientAdressZipCode;
            clientAdress.RoadAndNumber.Value = pluginProjectDataModel.ClientAdressRoadAndNumber;
            clientAdress.State.Value = string.Empty;
            clientAdress.Country.Value = pluginProjectDataModel.ClientCountry;
            projectData.Projektbeschreibung.Value = pluginProjectDataModel.Comment;

            systemAdress.City.Value = pluginProjectDataModel.SystemAdressCity;
            systemAdress.ZIPCode.Value = pluginProjectDataModel.SystemAdressZipCode;
            systemAdress.RoadAndNumber.Value = pluginProjectDataModel.SystemAdressRoadAndNumber;
            systemAdress.State.Value = string.Empty;
            systemAdress.Country.Value = pluginProjectDataModel.SystemCountry;

            // Example: zip "12345" and city "Town" give "12345 Town", which becomes the second
            // line of the client address and the whole system address text.
            string clientCity = pluginProjectDataModel.ClientAdressZipCode + " " + pluginProjectDataModel.ClientAdressCity;
            string customer = pluginProjectDataModel.FirstName + " " + pluginProjectDataModel.LastName;

            StringBuilder clientAdressString = new StringBuilder();
            clientAdressString.Append(pluginProjectDataModel.ClientAdressRoadAndNumber + "\n");
            clientAdressString.Append(clientCity);

            string systemCity = pluginProjectDataModel.SystemAdressZipCode + " " + pluginProjectDataModel.SystemAdressCity;
            systemAdress.Anschrift.Value = systemCity;
            // The client address text is street, newline, then zip and city; the system address
            // text keeps only zip and city.
            clientAdress.Anschrift.Value = clientAdressString.ToString();

            customerDetails.Mail.Value = pluginProjectDataModel.EMail;
            customerDetails.Telefon.Value = pluginProjectDataModel.Telephone;
            customerDetails.Telefax.Value = string.Empty;
            customerDetails.Kundennummer.Value = string.Empty;
            customerDetails.Unternehmen.Value = string.Empty;
            customerDetails.Ansprechpartner.Value = customer;

            projectData.Projekttitel.Value = pluginProjectDataModel.ProjectTitle;
            projectData.Projektnummer.Value = pluginProjectDataModel.OfferingNumber;

            meteo.SetMeteoFile(pluginProjectDataModel.ClimateDataFile);
            module.ModulanzahlDirekteEingabe.Value = pluginProjectDataModel.NumberOfModule;
            // The azimuth is turned into the module orientation using the hemisphere of the meteo
            // data; SetMeteoFile runs just before, so that data is the newly set climate file.
            module.ModulausrichtungDirekteEingabe.Value = module.AzimutToAusrichtung(pluginProjectDataModel.Azimut, ModelClass.Instance.Meteo.GeometricData.IsNordHalbkugel);
            // Switches the module area to count-based input so the count set just above is the one
            // used.
            module.IdxEingabeDirektGrafisch = ModuleArea.Generatorauslegung.Modulanzahl;
            module.ModulneigungDirekteEingabe.Value = pluginProjectDataModel.Inclination;
            
            // The first inverter entry's count is set to the number of modules, then its MPP list
            // is brought into line with it.
            inverterEntry.Haeufigkeit = pluginProjectDataModel.NumberOfModule;
            inverterEntry.AngleichenMppListe();

            // Redraws the view because these values are written after LoadFinished has already
            // drawn it.
            m_mainView.M_CurrentView.Invalidate();
            m_mainView.M_CurrentView.Update();
        }

        /// <summary>
        /// Returns true only when there are unsaved changes and the user picks Cancel; Yes saves
        /// and continues, even if that save was stopped, and No continues without saving.
        /// </summary>
        public bool SpeichernDialog()
        {
            if (WorkflowController.NeedSave())
            {
                DialogResult result1 = MessageBox.Show(Resources.SollenIhreAenderungenGespeichertWerden,
                                                 Resources.rs_Bestaetigung,
                                                 MessageBoxButtons.YesNoCancel);

                if (result1 == DialogResult.Yes)
                {
                    Speichern();
                }

                if (result1 == DialogResult.Cancel)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Save to the current FileName, asking for a name when there is none; read-only, locked or
        /// undeletable targets clear FileName and call this method again, which reopens the save
        /// dialog until a usable file is chosen or the dialog is cancelled.
        /// </summary>
        public void Speichern()
        {
            if (ErrorController.Instance.HasErrorsWithBlink())
                return;

            if (!StartUpCheckedOk())
            {
                return;
            }

            // Pushes values still sitting in bound controls into the model so the saved file
            // matches what is on screen.
            ReadValuesFromControl();
            string fileName = ModelClass.Instance.FileName;

            if (fileName != null)
            {
                //otherwise extraodinary ending for save, saveas overwrites template
                if (fileName.EndsWith(@".vlttemp"))
                {
                    fileName = null;
                }
            }

            //Always save in projectorder
            if (String.IsNullOrEmpty(fileName))
            {
                fileName = serializationManager.SaveFile(serializationManager.ProjFilter);
            }

            // An empty name means the save dialog was cancelled.
            if (fileName.IsEmpty())
            {
                return;
            }

            //Go back to dialog, if directory does not exits
            if (!Directory.Exists(Path.GetDirectoryName(fileName)))
            {
                fileName = serializationManager.SaveFile(serializationManager.ProjFilter);
                if (fileName.IsEmpty())
                {
                    return;
                }
            }

            if (File.Exists(fileName) && File.GetAttributes(fileName).HasFlag(FileAttributes.ReadOnly))
            {
                MessageBox.Show(Resources.DieDateiIstSchreibgeschuetztBitteWaehlenSieEinenAnderenSpeicherort);
                ModelClass.Instance.FileName = null;
                Speichern();
                return;
            }

            if (IsOpenElsewhere(fileName))
            {
                MessageBox.Show(Resources.RS_DateiGeoeffnet);
                ModelClass.Instance.FileName = null;
                Speichern();
                return;
            }

            // The project is first written to a file of the same name in the parent folder of the
            // configured temp directory, and is copied over the target only after that write.
            string currentDir = ProgramConfiguration.ConfigInfo.TempDir;
            string parentDir = Directory.GetParent(currentDir).FullName;

            // Example: target D:\p\a.ext with temp directory C:\x\tmp gives the staging file
            // C:\x\a.ext; a leftover file there is deleted first.
            string destFileName = Path.Combine(parentDir, Path.GetFileName(fileName));
            if (File.Exists(destFileName))
            {
                File.Delete(destFileName);
            }
            
            // FileName is set before writing, so the saved project and the window title already
            // carry the new path.
            ModelClass.Instance.FileName = fileName;
            SaveAndDuplicate(destFileName);

            // The old target is deleted before the copy; if that fails, the staging file stays and
            // the save starts again from the dialog.
            if (File.Exists(fileName))
            {
                try
                {
                    File.Delete(fileName);
                }
                catch (Exception)
                {
                    MessageBox.Show(Resources.RS_DateiGeoeffnet);
                    ModelClass.Instance.FileName = null;
                    Speichern();
                    return;
                }
            }

            // Copy with overwrite and then remove the staging file, so only the chosen target
            // remains.
            if (File.Exists(destFileName))
            {
                File.Copy(destFileName, fileName, true);
            }
            
            if (File.Exists(destFileName))
            {
                File.Delete(destFileName);
            }
        }

        /// <summary>
        /// Always asks for a new project file name; apart from that it follows the same staging,
        /// delete and copy steps as Speichern, and its retries go through Speichern with a cleared
        /// FileName, which again opens the save dialog.
        /// </summary>
        public void SpeichernUnter()
        {
            if (ErrorController.Instance.HasErrorsWithBlink())
                return;

            if (!StartUpCheckedOk())
            {
                return;
            }

            ReadValuesFromControl();
            string fileName = serializationManager.SaveFile(serializationManager.ProjFilter);

            if (fileName.IsEmpty())
            {
                return;
            }

            if (File.Exists(fileName) && File.GetAttributes(fileName).HasFlag(FileAttributes.ReadOnly))
            {
                MessageBox.Show(Resources.DieDateiIstSchreibgeschuetztBitteWaehlenSieEinenAnderenSpeicherort);
                ModelClass.Instance.FileName = null;
                Speichern();
                return;
            }

            if (IsOpenElsewhere(fileName))
            {
                MessageBox.Show(Resources.RS_DateiGeoeffnet);
                ModelClass.Instance.FileName = null;
                Speichern();
                return;
            }

            string currentDir = ProgramConfiguration.ConfigInfo.TempDir;
            string parentDir = Directory.GetParent(currentDir).FullName;

            string destFileName = Path.Combine(parentDir, Path.GetFileName(fileName));
            if (File.Exists(destFileName))
            {
                File.Delete(destFileName);
            }

            ModelClass.Instance.FileName = fileName;
            SaveAndDuplicate(destFileName);

            if (File.Exists(fileName))
            {
                try
                {
                    File.Delete(fileName);
                }
                catch (Exception)
                {
                    MessageBox.Show(Resources.RS_DateiGeoeffnet);
                    ModelClass.Instance.FileName = null;
                    Speichern();
                    return;
                }
            }

            if (File.Exists(destFileName))
            {
                File.Copy(destFileName, fileName, true);
            }

            if (File.Exists(destFileName))
            {
                File.Delete(destFileName);
            }
        }

        /// <summary>
        /// True when the existing target can't be opened exclusively, for example because another
        /// program holds it. Checked before anything is written, so a locked target leaves the
        /// project unsaved and the save dialog opens again.
        /// </summary>
        private static bool IsOpenElsewhere(string fileName)
        {
            if (!File.Exists(fileName))
                return false;
            try
            {
                // FileShare.None fails while any other handle on the file is open; the handle is
                // disposed at once, so this check holds no lock.
                using (File.Open(fileName, FileMode.Open, FileAccess.ReadWrite, FileShare.None)) { }
                return false;
            }
            catch (Exception)
            {
                return true;
            }
        }

        public void TestForUpdate()
        {
            PVDBViewLoader pvdbViewLoader = new PVDBViewLoader();
            pvdbViewLoader.UpdateProgramAndDB(false);
        }

        /// <summary>
        /// Writes the template directly to the chosen file with no staging copy, and FileName stays
        /// unchanged, so the open project keeps its own path.
        /// </summary>
        public void VorlageSpeichern()
        {
            if (ErrorController.Instance.HasErrorsWithBlink())
                return;

            if (!StartUpCheckedOk())
            {
                return;
            }

            ReadValuesFromControl();
            string fileName = serializationManager.SaveFile(serializationManager.TempFilter);

            if (fileName.IsEmpty())
            {
                return;
            }
            if (File.Exists(fileName))
            {
                try
                {
                    File.Delete(fileName);
                }
                catch (Exception)
                {
                    MessageBox.Show(Resources.RS_DateiGeoeffnet);
                    VorlageSpeichern();
                    return;
                }
            }
            Save.SaveProject(fileName);
        }

        public void ConfigureFavorites()
        {
            PVDBViewLoader pvdbViewLoader = new PVDBViewLoader();
            // After the favourites dialog for PV modules, the view goes to the PV field page,
            // where modules are chosen.
            pvdbViewLoader.ConfigureFavorites(DBProductTypeInfo.PvModuleId);
            GoToPvModulSelection();
        }

        public void SetMainFormText()
        {
            m_mainView.SetMainFormText();
        }

        internal void GoToMainMaske()
        {
            GoToSelectedItem(nameof(MainPagesEnum.ucSystem));
        }

        internal void GoToPvModulSelection()
        {
            GoToSelectedItem(nameof(MainPagesEnum.ucPvField));
        }

        internal void GoToInverterSelection()
        {
            GoToSelectedItem(nameof(MainPagesEnum.ucInverters));
        }

        public GoToFixPageEvent GoToNextPage { get; set; }
        public GoToFixPageEvent GoToPreviousPage { get; set; }

        public void SetCursorWaiting()
        {
            // The wait cursor comes from ColorsPV, not from the standard Cursors set.
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
        }

        public void SetCursorDefault()
        {
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// The new-project template is loaded first and the file is loaded on top of it; NEC
        /// temperatures and sizing factors are recalculated only when Visual3DController doesn't
        /// report an empty project with 3D.
        /// </summary>
        private void OpenTemplate(string fileName)
        {
            Load.LoadNewProjectTemplate();
            Load.LoadProject(fileName);
            if (Visual3DController.EmptyProjectAnd3D)
            {
                return;
            }
            NECTemperaturesReader.CalculateNecTemperatures();
            DimensionierungsfaktorBerechnen.Recalculate();
        }

        /// <summary>
        /// FileName is set only after loading, so a load that throws leaves the previous name; the
        /// cursor is reset only if loading returns normally.
        /// </summary>
        private void OpenAndLoad(string fileName)
        {
            SetCursorWaiting();
            OpenTemplate(fileName);
            SetCursorDefault();
            ModelClass.Instance.FileName = fileName;
        }

        /// <summary>
        /// Repeats the redraw and page-set steps of LoadFinished; NeuMitVorlage then calls
        /// LoadFinished as well.
        /// </summary>
        private void OpenFullTemplate(string fileName)
        {
            if (!LoadFile.TestIfCanLoad(fileName))
                return;

            OpenTemplate(fileName);
            m_mainView.M_CurrentView.Invalidate();
            m_mainView.M_CurrentView.Update();
            if (SetPagesForProjectType != null)
            {
                SetPagesForProjectType();
            }
        }

        private void ReadValuesFromControl()
        {
            IEnumerable<Control> allControls = GuiConfig.GetAllControls(m_mainView.M_CurrentView);
            // Collects every Binding of every control in the current view, however deeply nested,
            // as far as GuiConfig.GetAllControls returns them.
            var bindings = allControls.SelectMany(a => a.DataBindings.Cast<Binding>(), (a, b) => b);
            foreach (var binding in bindings)
            {
                // WriteValue copies the control's current value to its data source even if the
                // control hasn't been validated yet.
                binding.WriteValue();
            }
        }

        public void SaveDb()
        {
            serializationManager.SaveDb();
        }

        /// <summary>
        /// Despite its name, this only writes the project to the given staging path; copying to the
        /// target is done by the callers.
        /// </summary>
        private void SaveAndDuplicate(string fileName)
        {
            SetCursorWaiting();
            Save.SaveProject(fileName);
            WorkflowController.SetTempMemBytes();
            SetMainFormText();
            // After a save from the view named ApplicationBlocksView, navigation moves to the PV
            // module selection page.
            if(m_mainView.M_CurrentView.Name == "ApplicationBlocksView")
            {
                GoToPvModulSelection();
            }
            SetCursorDefault();
        }
    }
}
