/*
 * Lets the user edit contact data, a photo, the projects folder, a few behaviour switches and
 * regional settings, all held in the shared IniObj.Instance object. The constructor builds the
 * controls, selects the requested tab and calls LoadData, which copies every value from IniObj
 * into the controls. OnClickOK has the regional settings control save first, writes the other
 * values back and persists them with IniObj.Instance.Save. The photo path in m_strPhotoFile is
 * shared by the open, clear and drag-and-drop handlers, which all go through LoadPhoto. The three
 * reset buttons ask for confirmation, set reset flags on IniObj and restart the application.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using QuareTix.Common;
using System.IO;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.Common.Forms;

namespace QuareTix.PV.Main.GUI
{
    #region  FormSettings

    public partial class FormSettings : Form
    {
        #region Contructors and Destructors
        #region FormSettings
        public FormSettings(SettingsGroup tab)
            : base()
        {
            this.InitializeComponent();

            // Create new UserControl for regional settings
            this.ucRegionalSettings1 = new ucRegionalSettings();
            // The regional settings control is created here rather than in InitializeComponent and
            // placed on the Benutzerdaten tab page.
            this.utpBenutzerdaten.Controls.Add(this.ucRegionalSettings1);

            // Runs after the regional settings control is added, so that control is already part
            // of the form's control tree.
            GuiConfig.Instance.ConfigureControls(this);

            this.cmdResetOptions.Image = Images.loeschen;
            this.cmdClearDB.Image = Images.loeschen;
            this.cmdResetAll.Image = Images.loeschen;
            this.m_txtChangeDatabaseMessage.ForeColor = SystemColors.ControlDarkDark;
            this.DefaultMessage.ForeColor = SystemColors.ControlDarkDark;
            // The resource text takes Environment.NewLine as its {0} argument, so line breaks in
            // the text come from the running platform.
            this.DefaultMessage.Text = string.Format(Properties.Resources.RS_ResetOptionsText, Environment.NewLine);
            this.m_txtChangeDatabaseMessage.Text = string.Format(Properties.Resources.RS_ResetDB, Environment.NewLine);

            // InitializeComponent adds four tabs in the order Grundeinstellungen, Projektroot,
            // Benutzerdaten, Reset, so the value of tab must map to an index from 0 to 3.
            this.utcExample.Tabs[(int)tab].Selected = true;

            // Runs last, after every control exists, because LoadData also positions buttons and
            // fills the regional settings control.
            this.LoadData();
        }
        #endregion FormSettings
        #endregion Contructors and Destructors
        #region Methods
        #region MessageFormClose
        /// <summary>
        /// Returns true only when the user presses OK; the reset handlers use it to guard the
        /// restart.
        /// </summary>
        private bool ShowMessageFormClose()
        {
            var dlgR = MessageBox.Show(
                string.Format(Properties.Resources.RS_SpeichernUndSchliesen, Environment.NewLine)
                , ProgramInfo.ProgrammNameVersionRelease
                , MessageBoxButtons.OKCancel);

            return dlgR == DialogResult.OK;
        }
        #endregion MessageFormClose
        #region OnHelpRequest
        private void OnHelpRequest(object sender, HelpEventArgs e)
        {
            new ConfigController().ShowHelp(HelpIDs.Optionen);
        }
        #endregion OnHelpRequest
        #region SelectDirectory
        /// <summary>
        /// Opens the folder dialog on path and returns the chosen folder. The dialog result is not
        /// checked, so after Cancel SelectedPath still holds the preset path and that folder comes
        /// back.
        /// </summary>
        private string SelectDirectory(string path)
        {
            this.fbsDirectoryDialog.ShowNewFolderButton = false;
            this.fbsDirectoryDialog.Description = Properties.Resources.RS_WaehlenSieDasNeueVerzeichnisAus
                + Environment.NewLine + Environment.NewLine;
            this.fbsDirectoryDialog.SelectedPath = path;

            this.fbsDirectoryDialog.ShowDialog(this);
            return FileFunctions.IncludeSlash(this.fbsDirectoryDialog.SelectedPath);
        }
        #endregion SelectDirectory
        #region Method LoadData

        private void LoadData()
        {
            IniObj.Benutzerdaten userData = IniObj.Instance.UserData;
            this.m_txtAnsprechpartner.Text = userData.Ansprechpartner;
            this.m_txtUnternehmen.Text = userData.Unternehmen;
            this.m_txtAdresse1.Text = userData.Adresse1;
            this.m_txtAdresse2.Text = userData.Adresse2;
            this.m_txtLand.Text = userData.Land;
            this.m_txtFon.Text = userData.Telefon;
            this.m_txtFax.Text = userData.Telefax;
            this.m_txtMail.Text = userData.EMail;
            this.m_strPhotoFile = userData.Bildpfad;
            this.chkOfflineUpdate.Checked = IniObj.Instance.Update.IsOnceADay;
            this.chkChangePage.Checked = IniObj.Instance.ShowPageChangeMessage;
            this.chkAbortMessage.Checked = IniObj.Instance.ShowSimulationAbortedMessage;
            this.chkHourlyResults.Checked = IniObj.Instance.Results.SaveHourlySimulationResults;
            this.m_chkCalculateYieldLossDueToShading.Checked = IniObj.Instance.Results.CalculateYieldLossDueToShading;
            this.LoadPhoto();
            // The projects folder is shown from ConfigInfo.UserProjectsDir, while OnClickOK writes
            // it to both ConfigInfo and IniObj.Projekte.
            this.m_txtSearchPath.Text = ConfigInfo.UserProjectsDir;
            this.AdjustButtonPostion();
            this.ucRegionalSettings1.LoadData();
        }

        /// <summary>
        /// Lines the three reset buttons up to one left edge, 10 pixels past the widest of the
        /// three labels. Example: label Right values 120, 180 and 150 give every button Left = 190.
        /// </summary>
        private void AdjustButtonPostion()
        {
            // resize for corrrect position of buttons

            var maxRight = Math.Max(this.lblReset.Right, this.lblResetIni.Right);
            maxRight = Math.Max(maxRight, this.lblDB.Right);
            maxRight = maxRight + 10;
            var leftPos = maxRight;
            this.cmdResetOptions.Left = this.cmdClearDB.Left = this.cmdResetAll.Left = leftPos;
        }
        #endregion Method LoadData

        #region Method LoadPhoto

        /// <summary>
        /// Shows the image named by m_strPhotoFile and enables the clear button only when an image
        /// was loaded.
        /// </summary>
        private void LoadPhoto()
        {
            // The old bitmap is detached before it is disposed, so the picture box never holds a
            // disposed image.
            var previousImage = upbPhoto.Image as IDisposable;
            upbPhoto.Image = null;
            if (previousImage != null)
                previousImage.Dispose();
            if (string.IsNullOrEmpty(m_strPhotoFile))
            {
                upbPhoto.Image = null;
            }
            else if (!File.Exists(m_strPhotoFile))
            {
                // A relative path not found from the current directory is tried again relative to
                // the executable's folder.
                if (!Path.IsPathRooted(m_strPhotoFile))
                {
                    string pathexecutable = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), m_strPhotoFile);
                    if (File.Exists(pathexecutable))
                    {
                        LoadPhotoIntern(pathexecutable);
                        // On success the stored path becomes the absolute path, so OnClickOK saves
                        // the resolved location in Bildpfad.
                        m_strPhotoFile = pathexecutable;
                    }
                    else
                        upbPhoto.Image = null;
                }
                else
                    upbPhoto.Image = null;
            }
            else
                LoadPhotoIntern(m_strPhotoFile);
            //set enabled property of clear button
            SetEnabledCmdClearBild();
        }

        private void LoadPhotoIntern(string photo)
        {
            try
            {
                // The bitmap read from the file is copied and the original is disposed at once, so
                // the file is not kept locked by GDI+ while the form is open.
                using (var source = new System.Drawing.Bitmap(photo))
                {
                    upbPhoto.Image = new System.Drawing.Bitmap(source);
                }
            }
            catch (ArgumentException)
            {
                // A file that is not a readable image throws ArgumentException; the photo is then
                // just left empty.
                upbPhoto.Image = null;
            }
        }

        #endregion Method LoadPhoto

        #region Method OnClickResetdb
        /// <summary>
        /// Only sets the flag; nothing else happens until the application restarts.
        /// </summary>
        static private void OnClickResetdb()
        {
            IniObj.Instance.ResetDb = true;
        }
        #endregion Method OnClickResetdb

        #region Method OnClickResetIni
        static private void OnClickResetIni()
        {
            IniObj.Instance.ResetIni = true;
        }
        #endregion Method OnClickResetIni

        #region Method SetEnabledCmdClearBild
        private void SetEnabledCmdClearBild()
        {
            this.cmdClearPhoto.Enabled = upbPhoto.Image != null;
        }
        #endregion Method SetEnabledCmdClearBild
        #region Method OnClickOK
        
        /// <summary>
        /// Handles OK. If the regional settings cannot be saved, it returns at once and no other
        /// value is written or persisted.
        /// </summary>
        private void OnClickOK(object sender, EventArgs e)
        {
            var saveSuccessfull = this.ucRegionalSettings1.SaveData();
            if (!saveSuccessfull)
                return;
            #region Speichern
            // All values are copied into IniObj before Save, so a single Save persists the whole
            // dialog.
            var pBenutzerdaten = IniObj.Instance.UserData;

            pBenutzerdaten.Ansprechpartner = m_txtAnsprechpartner.Text;
            pBenutzerdaten.Unternehmen = m_txtUnternehmen.Text;
            pBenutzerdaten.Adresse1 = m_txtAdresse1.Text;
            pBenutzerdaten.Adresse2 = m_txtAdresse2.Text;
            pBenutzerdaten.Land = m_txtLand.Text;
            pBenutzerdaten.Telefon = m_txtFon.Text;
            pBenutzerdaten.Telefax = m_txtFax.Text;
            pBenutzerdaten.EMail = m_txtMail.Text;
            pBenutzerdaten.Bildpfad = m_strPhotoFile;

            IniObj.Instance.Update.IsOnceADay = this.chkOfflineUpdate.Checked;
            IniObj.Instance.ShowPageChangeMessage = this.chkChangePage.Checked;
            IniObj.Instance.ShowSimulationAbortedMessage = this.chkAbortMessage.Checked;
            IniObj.Instance.Results.SaveHourlySimulationResults = this.chkHourlyResults.Checked;
            IniObj.Instance.Results.CalculateYieldLossDueToShading = this.m_chkCalculateYieldLossDueToShading.Checked;

            IniObj.Instance.Projekte = this.m_txtSearchPath.Text;
            ConfigInfo.UserProjectsDir = this.m_txtSearchPath.Text;
            
            // Persists every value assigned above.
            IniObj.Instance.Save();

            this.Close();
            #endregion
        }
        
        #endregion Method OnClickOK
        #region Method OnClickOpenPhoto
        /// <summary>
        /// A new dialog from FileDialogFactory replaces the one built in InitializeComponent each
        /// time the button is clicked.
        /// </summary>
        private void OnClickOpenPhoto(object sender, EventArgs e)
        {
            this.fdlgOpenPhoto = FileDialogFactory.GetOpenFileDialog(Properties.Resources.RS_BildDateienBMP);
            DialogResult dlgR = this.fdlgOpenPhoto.ShowDialog(this);

            if (dlgR == DialogResult.OK)
            {
                m_strPhotoFile = fdlgOpenPhoto.FileName;
                LoadPhoto();
            }
        }
        #endregion Method OnClickOpenPhoto
        #region Method OnClickClearPhoto
        private void OnClickClearPhoto(object sender, EventArgs e)
        {
            // An empty path makes LoadPhoto clear the picture and disable the clear button;
            // OnClickOK then stores the empty path.
            m_strPhotoFile = string.Empty;
            LoadPhoto();
        }
        #endregion Method OnClickClearPhoto
        #region Method OnClickDirectoryDialog
        private void OnClickDirectoryDialog(object sender, EventArgs e)
        {
            this.m_txtSearchPath.Text = SelectDirectory(this.m_txtSearchPath.Text);
        }
        #endregion Method OnClickDirectoryDialog
        #region Method OnClickHelp
        private void OnClickHelp(object sender, EventArgs e)
        {
            new ConfigController().ShowHelp(HelpIDs.Optionen);
        }
        #endregion Method OnClickHelp
        #region Method OnRestart
        private void OnRestart()
        {
            Application.Restart();
        }
        #endregion Method OnRestart

        #region Method OnClickResetDBAndOptions
        /// <summary>
        /// Sets both reset flags before the single restart, only after the user confirms.
        /// </summary>
        private void OnClickResetDBAndOptions(object sender, EventArgs e)
        {
            if (ShowMessageFormClose())
            {
                OnClickResetdb();
                OnClickResetIni();
                OnRestart();
            }
        }
        #endregion Method OnClickResetDBAndOptions
        #region Method OnClickResetDB
        private void OnClickResetDB(object sender, EventArgs e)
        {
            if (ShowMessageFormClose())
            {
                OnClickResetdb();
                OnRestart();
            }
        }
        #endregion Method OnClickResetDB
        #region Method OnClickResetOptions
        private void OnClickResetOptions(object sender, EventArgs e)
        {
            if (ShowMessageFormClose())
            {
                OnClickResetIni();
                OnRestart();
            }
        }
        #endregion Method OnClickResetOptions
        #endregion Methods
        #region EventHandlers
        #region OnFiledData_Validating
        /// <summary>
        /// Attached to the eight contact text editors. It never cancels validation; it cuts the
        /// text to 50 characters. Example: a 60-character entry keeps its first 50.
        /// </summary>
        private void OnFiledData_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Any other sender is ignored, so the cast below cannot fail.
            if(!(sender is Infragistics.Win.UltraWinEditors.UltraTextEditor))
                return;
            var editor = sender as Infragistics.Win.UltraWinEditors.UltraTextEditor;
            // short Check
            if (editor.Text.Length > 50)
            {
                editor.Text = editor.Text.Substring(0, 50);
            }
        }
        #endregion OnFiledData_Validating

        #region OnPhotoDragAndDrop
        /// <summary>
        /// Takes the first dropped file whose extension occurs in the image filter resource text;
        /// the remaining files are ignored.
        /// </summary>
        private void OnPhotoDragAndDrop(object sender, DragEventArgs e)
        {
            string[] pathArray = (string[])e.Data.GetData(DataFormats.FileDrop);
            foreach (string path in pathArray)
            {
                string pathEnding = Path.GetExtension(path) ?? "";
                // The string Contains check matches case-sensitively, so an extension must appear
                // in the filter text in the same letter case.
                if (pathEnding.Length > 0 && Properties.Resources.RS_BildDateienBMP.Contains(pathEnding))
                {
                    m_strPhotoFile = path;
                    LoadPhoto();
                    break;
                }
            }
        }
        #endregion OnPhotoDragAndDrop
        #region OnPhotoDragEnter
        /// <summary>
        /// Offers a copy only when the drop holds files and at least one passes the same extension
        /// test used on drop.
        /// </summary>
        private void OnPhotoDragEnter(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                string[] pathArray = (string[])e.Data.GetData(DataFormats.FileDrop);
                foreach (string path in pathArray)
                {
                    string pathEnding = Path.GetExtension(path) ?? "";
                    if (pathEnding.Length > 0 && Properties.Resources.RS_BildDateienBMP.Contains(pathEnding))
                    {
                        e.Effect = DragDropEffects.Copy;
                        break;
                    }
                }
            }
        }
        #endregion OnPhotoDragEnter

        #region OnDispose
        /// <summary>
        /// Besides the designer components, it disposes the bitmap that LoadPhotoIntern created and
        /// the form owns.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            if (disposing && upbPhoto != null && upbPhoto.Image is IDisposable)
            {
                ((IDisposable)upbPhoto.Image).Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion OnDispose
        #endregion EventHandlers
        #region InitializeComponent

        #region Method InitializeComponent
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSettings));
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab8 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab9 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab10 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab11 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            this.utpGrundeinstellungen = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tblGrundeinstellungen = new System.Windows.Forms.TableLayoutPanel();
            this.tblBenutzerdaten = new System.Windows.Forms.TableLayoutPanel();
            this.m_txtMail = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.upbPhoto = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.m_txtFax = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.m_txtFon = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.m_txtLand = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.m_txtAdresse2 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.m_txtAdresse1 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblPostleitzahl = new System.Windows.Forms.Label();
            this.lblOrt = new System.Windows.Forms.Label();
            this.lblAdresse1 = new System.Windows.Forms.Label();
            this.lblAdresse2 = new System.Windows.Forms.Label();
            this.lblLand = new System.Windows.Forms.Label();
            this.lblTelefon = new System.Windows.Forms.Label();
            this.lblTelefax = new System.Windows.Forms.Label();
            this.m_txtAnsprechpartner = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.m_txtUnternehmen = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblBildpfad = new System.Windows.Forms.Label();
            this.pnlPhotoBottom = new System.Windows.Forms.Panel();
            this.cmdClearPhoto = new System.Windows.Forms.Button();
            this.cmdOpenPhoto = new System.Windows.Forms.Button();
            this.utpProjektroot = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tblGrundskalierung = new System.Windows.Forms.TableLayoutPanel();
            this.lblGrundskalierung = new System.Windows.Forms.Label();
            this.cmdDirectoryDialog = new System.Windows.Forms.Button();
            this.m_txtSearchPath = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.chkOfflineUpdate = new System.Windows.Forms.CheckBox();
            this.chkAbortMessage = new System.Windows.Forms.CheckBox();
            this.chkChangePage = new System.Windows.Forms.CheckBox();
            this.chkHourlyResults = new System.Windows.Forms.CheckBox();
            this.utpBenutzerdaten = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.utpReset = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tblProject = new System.Windows.Forms.TableLayoutPanel();
            this.pnlChangeDatabaseMessage = new System.Windows.Forms.Panel();
            this.m_gbxChangeDatabaseMessage = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_txtChangeDatabaseMessage = new System.Windows.Forms.RichTextBox();
            this.pnlDefaultMessage = new System.Windows.Forms.Panel();
            this.m_gbxDefaultMessage = new Infragistics.Win.Misc.UltraGroupBox();
            this.DefaultMessage = new System.Windows.Forms.RichTextBox();
            this.pnlOptions = new System.Windows.Forms.Panel();
            this.lblResetIni = new System.Windows.Forms.Label();
            this.cmdResetOptions = new System.Windows.Forms.Button();
            this.pnlDb = new System.Windows.Forms.Panel();
            this.lblDB = new System.Windows.Forms.Label();
            this.cmdClearDB = new System.Windows.Forms.Button();
            this.pnlResetDbAndOptions = new System.Windows.Forms.Panel();
            this.lblReset = new System.Windows.Forms.Label();
            this.cmdResetAll = new System.Windows.Forms.Button();
            this.fdlgOpenPhoto = new System.Windows.Forms.OpenFileDialog();
            this.utcExample = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.ultraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.cmdHelp = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.cmdOk = new System.Windows.Forms.Button();
            this.fbsDirectoryDialog = new System.Windows.Forms.FolderBrowserDialog();
            this.tblTabGrundeinstellungen = new System.Windows.Forms.TableLayoutPanel();
            this.SIunitsystemsource = new System.Windows.Forms.BindingSource(this.components);
            this.m_chkCalculateYieldLossDueToShading = new System.Windows.Forms.CheckBox();
            this.utpGrundeinstellungen.SuspendLayout();
            this.tblGrundeinstellungen.SuspendLayout();
            this.tblBenutzerdaten.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtMail)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtFax)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtFon)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtLand)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtAdresse2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtAdresse1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtAnsprechpartner)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtUnternehmen)).BeginInit();
            this.pnlPhotoBottom.SuspendLayout();
            this.utpProjektroot.SuspendLayout();
            this.tblGrundskalierung.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtSearchPath)).BeginInit();
            this.utpReset.SuspendLayout();
            this.tblProject.SuspendLayout();
            this.pnlChangeDatabaseMessage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_gbxChangeDatabaseMessage)).BeginInit();
            this.m_gbxChangeDatabaseMessage.SuspendLayout();
            this.pnlDefaultMessage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_gbxDefaultMessage)).BeginInit();
            this.m_gbxDefaultMessage.SuspendLayout();
            this.pnlOptions.SuspendLayout();
            this.pnlDb.SuspendLayout();
            this.pnlResetDbAndOptions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.utcExample)).BeginInit();
            this.utcExample.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SIunitsystemsource)).BeginInit();
            this.SuspendLayout();
            // 
            // utpGrundeinstellungen
            // 
            this.utpGrundeinstellungen.Controls.Add(this.tblGrundeinstellungen);
            resources.ApplyResources(this.utpGrundeinstellungen, "utpGrundeinstellungen");
            this.utpGrundeinstellungen.Name = "utpGrundeinstellungen";
            // 
            // tblGrundeinstellungen
            // 
            this.tblGrundeinstellungen.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tblGrundeinstellungen, "tblGrundeinstellungen");
            this.tblGrundeinstellungen.Controls.Add(this.tblBenutzerdaten, 0, 0);
            this.tblGrundeinstellungen.Name = "tblGrundeinstellungen";
            // 
            // tblBenutzerdaten
            // 
            resources.ApplyResources(this.tblBenutzerdaten, "tblBenutzerdaten");
            this.tblBenutzerdaten.Controls.Add(this.m_txtMail, 2, 8);
            this.tblBenutzerdaten.Controls.Add(this.upbPhoto, 2, 9);
            this.tblBenutzerdaten.Controls.Add(this.m_txtFax, 2, 7);
            this.tblBenutzerdaten.Controls.Add(this.m_txtFon, 2, 6);
            this.tblBenutzerdaten.Controls.Add(this.m_txtLand, 2, 5);
            this.tblBenutzerdaten.Controls.Add(this.m_txtAdresse2, 2, 4);
            this.tblBenutzerdaten.Controls.Add(this.m_txtAdresse1, 2, 3);
            this.tblBenutzerdaten.Controls.Add(this.lblPostleitzahl, 1, 1);
            this.tblBenutzerdaten.Controls.Add(this.lblOrt, 1, 2);
            this.tblBenutzerdaten.Controls.Add(this.lblAdresse1, 1, 3);
            this.tblBenutzerdaten.Controls.Add(this.lblAdresse2, 1, 5);
            this.tblBenutzerdaten.Controls.Add(this.lblLand, 1, 6);
            this.tblBenutzerdaten.Controls.Add(this.lblTelefon, 1, 7);
            this.tblBenutzerdaten.Controls.Add(this.lblTelefax, 1, 8);
            this.tblBenutzerdaten.Controls.Add(this.m_txtAnsprechpartner, 2, 1);
            this.tblBenutzerdaten.Controls.Add(this.m_txtUnternehmen, 2, 2);
            this.tblBenutzerdaten.Controls.Add(this.lblBildpfad, 1, 9);
            this.tblBenutzerdaten.Controls.Add(this.pnlPhotoBottom, 3, 9);
            this.tblBenutzerdaten.Name = "tblBenutzerdaten";
            // 
            // m_txtMail
            // 
            this.tblBenutzerdaten.SetColumnSpan(this.m_txtMail, 2);
            resources.ApplyResources(this.m_txtMail, "m_txtMail");
            this.m_txtMail.Name = "m_txtMail";
            this.m_txtMail.Validating += new System.ComponentModel.CancelEventHandler(this.OnFiledData_Validating);
            // 
            // upbPhoto
            // 
            this.upbPhoto.AllowDrop = true;
            resources.ApplyResources(this.upbPhoto, "ebvE");
            this.upbPhoto.BorderShadowColor = System.Drawing.Color.Empty;
            this.upbPhoto.Name = "ebvE";
            this.upbPhoto.DragDrop += new System.Windows.Forms.DragEventHandler(this.OnPhotoDragAndDrop);
            this.upbPhoto.DragEnter += new System.Windows.Forms.DragEventHandler(this.OnPhotoDragEnter);
            // 
            // m_txtFax
            // 
            this.tblBenutzerdaten.SetColumnSpan(this.m_txtFax, 2);
            resources.ApplyResources(this.m_txtFax, "m_txtFax");
            this.m_txtFax.Name = "m_txtFax";
            this.m_txtFax.Validating += new System.ComponentModel.CancelEventHandler(this.OnFiledData_Validating);
            // 
            // m_txtFon
            // 
            this.tblBenutzerdaten.SetColumnSpan(this.m_txtFon, 2);
            resources.ApplyResources(this.m_txtFon, "m_txtFon");
            this.m_txtFon.Name = "m_txtFon";
            this.m_txtFon.Validating += new System.ComponentModel.CancelEventHandler(this.OnFiledData_Validating);
            // 
            // m_txtLand
            // 
            this.tblBenutzerdaten.SetColumnSpan(this.m_txtLand, 2);
            resources.ApplyResources(this.m_txtLand, "m_txtLand");
            this.m_txtLand.Name = "m_txtLand";
            this.m_txtLand.Validating += new System.ComponentModel.CancelEventHandler(this.OnFiledData_Validating);
            // 
            // m_txtAdresse2
            // 
            this.m_txtAdresse2.AcceptsReturn = true;
            this.tblBenutzerdaten.SetColumnSpan(this.m_txtAdresse2, 2);
            resources.ApplyResources(this.m_txtAdresse2, "m_txtAdresse2");
            this.m_txtAdresse2.Name = "m_txtAdresse2";
            this.m_txtAdresse2.Validating += new System.ComponentModel.CancelEventHandler(this.OnFiledData_Validating);
            // 
            // m_txtAdresse1
            // 
            this.tblBenutzerdaten.SetColumnSpan(this.m_txtAdresse1, 2);
            resources.ApplyResources(this.m_txtAdresse1, "m_txtAdresse1");
            this.m_txtAdresse1.Name = "m_txtAdresse1";
            this.m_txtAdresse1.Validating += new System.ComponentModel.CancelEventHandler(this.OnFiledData_Validating);
            // 
            // lblPostleitzahl
            // 
            resources.ApplyResources(this.lblPostleitzahl, "lblPostleitzahl");
            this.lblPostleitzahl.Name = "lblPostleitzahl";
            // 
            // lblOrt
            // 
            resources.ApplyResources(this.lblOrt, "lblOrt");
            this.lblOrt.Name = "lblOrt";
            // 
            // lblAdresse1
            // 
            resources.ApplyResources(this.lblAdresse1, "lblAdresse1");
            this.lblAdresse1.Name = "lblAdresse1";
            // 
            // lblAdresse2
            // 
            resources.ApplyResources(this.lblAdresse2, "lblAdresse2");
            this.lblAdresse2.Name = "lblAdresse2";
            // 
            // lblLand
            // 
            resources.ApplyResources(this.lblLand, "lblLand");
            this.lblLand.Name = "lblLand";
            // 
            // lblTelefon
            // 
            resources.ApplyResources(this.lblTelefon, "lblTelefon");
            this.lblTelefon.Name = "lblTelefon";
            // 
            // lblTelefax
            // 
            resources.ApplyResources(this.lblTelefax, "lblTelefax");
            this.lblTelefax.Name = "lblTelefax";
            // 
            // m_txtAnsprechpartner
            // 
            this.tblBenutzerdaten.SetColumnSpan(this.m_txtAnsprechpartner, 2);
            resources.ApplyResources(this.m_txtAnsprechpartner, "m_txtAnsprechpartner");
            this.m_txtAnsprechpartner.Name = "m_txtAnsprechpartner";
            this.m_txtAnsprechpartner.Validating += new System.ComponentModel.CancelEventHandler(this.OnFiledData_Validating);
            // 
            // m_txtUnternehmen
            // 
            this.tblBenutzerdaten.SetColumnSpan(this.m_txtUnternehmen, 2);
            resources.ApplyResources(this.m_txtUnternehmen, "m_txtUnternehmen");
            this.m_txtUnternehmen.Name = "m_txtUnternehmen";
            this.m_txtUnternehmen.Validating += new System.ComponentModel.CancelEventHandler(this.OnFiledData_Validating);
            // 
            // lblBildpfad
            // 
            resources.ApplyResources(this.lblBildpfad, "lblBildpfad");
            this.lblBildpfad.Name = "lblBildpfad";
            // 
            // pnlPhotoBottom
            // 
            this.pnlPhotoBottom.Controls.Add(this.cmdClearPhoto);
            this.pnlPhotoBottom.Controls.Add(this.cmdOpenPhoto);
            resources.ApplyResources(this.pnlPhotoBottom, "pnlPhotoBottom");
            this.pnlPhotoBottom.Name = "pnlPhotoBottom";
            // 
            // cmdClearPhoto
            // 
            resources.ApplyResources(this.cmdClearPhoto, "cmdClearPhoto");
            this.cmdClearPhoto.Image = Images.loeschen;
            this.cmdClearPhoto.Name = "cmdClearPhoto";
            this.cmdClearPhoto.TabStop = false;
            this.cmdClearPhoto.UseVisualStyleBackColor = true;
            this.cmdClearPhoto.Click += new System.EventHandler(this.OnClickClearPhoto);
            // 
            // cmdOpenPhoto
            // 
            resources.ApplyResources(this.cmdOpenPhoto, "cmdOpenPhoto");
            this.cmdOpenPhoto.Image = Images.projekt_oeffnen;
            this.cmdOpenPhoto.Name = "cmdOpenPhoto";
            this.cmdOpenPhoto.UseVisualStyleBackColor = true;
            this.cmdOpenPhoto.Click += new System.EventHandler(this.OnClickOpenPhoto);
            // 
            // utpProjektroot
            // 
            this.utpProjektroot.Controls.Add(this.tblGrundskalierung);
            resources.ApplyResources(this.utpProjektroot, "utpProjektroot");
            this.utpProjektroot.Name = "utpProjektroot";
            // 
            // tblGrundskalierung
            // 
            resources.ApplyResources(this.tblGrundskalierung, "tblGrundskalierung");
            this.tblGrundskalierung.Controls.Add(this.lblGrundskalierung, 1, 1);
            this.tblGrundskalierung.Controls.Add(this.cmdDirectoryDialog, 3, 1);
            this.tblGrundskalierung.Controls.Add(this.m_txtSearchPath, 2, 1);
            this.tblGrundskalierung.Controls.Add(this.chkOfflineUpdate, 1, 2);
            this.tblGrundskalierung.Controls.Add(this.chkAbortMessage, 1, 5);
            this.tblGrundskalierung.Controls.Add(this.chkChangePage, 1, 4);
            this.tblGrundskalierung.Controls.Add(this.chkHourlyResults, 1, 6);
            this.tblGrundskalierung.Controls.Add(this.m_chkCalculateYieldLossDueToShading, 1, 7);
            this.tblGrundskalierung.Name = "tblGrundskalierung";
            // 
            // lblGrundskalierung
            // 
            resources.ApplyResources(this.lblGrundskalierung, "lblGrundskalierung");
            this.lblGrundskalierung.Name = "lblGrundskalierung";
            // 
            // cmdDirectoryDialog
            // 
            resources.ApplyResources(this.cmdDirectoryDialog, "cmdDirectoryDialog");
            this.cmdDirectoryDialog.Image = Images.projekt_oeffnen;
            this.cmdDirectoryDialog.Name = "cmdDirectoryDialog";
            this.cmdDirectoryDialog.UseVisualStyleBackColor = true;
            this.cmdDirectoryDialog.Click += new System.EventHandler(this.OnClickDirectoryDialog);
            // 
            // m_txtSearchPath
            // 
            resources.ApplyResources(this.m_txtSearchPath, "m_txtSearchPath");
            this.m_txtSearchPath.Name = "m_txtSearchPath";
            this.m_txtSearchPath.ReadOnly = true;
            this.m_txtSearchPath.TabStop = false;
            // 
            // chkOfflineUpdate
            // 
            resources.ApplyResources(this.chkOfflineUpdate, "chkOfflineUpdate");
            this.tblGrundskalierung.SetColumnSpan(this.chkOfflineUpdate, 2);
            this.chkOfflineUpdate.Name = "chkOfflineUpdate";
            this.chkOfflineUpdate.UseVisualStyleBackColor = true;
            // 
            // chkAbortMessage
            // 
            resources.ApplyResources(this.chkAbortMessage, "chkAbortMessage");
            this.tblGrundskalierung.SetColumnSpan(this.chkAbortMessage, 2);
            this.chkAbortMessage.Name = "chkAbortMessage";
            this.chkAbortMessage.UseVisualStyleBackColor = true;
            // 
            // chkChangePage
            // 
            resources.ApplyResources(this.chkChangePage, "chkChangePage");
            this.tblGrundskalierung.SetColumnSpan(this.chkChangePage, 2);
            this.chkChangePage.Name = "chkChangePage";
            this.chkChangePage.UseVisualStyleBackColor = true;
            // 
            // chkHourlyResults
            // 
            resources.ApplyResources(this.chkHourlyResults, "chkHourlyResults");
            this.tblGrundskalierung.SetColumnSpan(this.chkHourlyResults, 2);
            this.chkHourlyResults.Name = "chkHourlyResults";
            this.chkHourlyResults.UseVisualStyleBackColor = true;
            // 
            // utpBenutzerdaten
            // 
            resources.ApplyResources(this.utpBenutzerdaten, "utpBenutzerdaten");
            this.utpBenutzerdaten.Name = "utpBenutzerdaten";
            // 
            // utpReset
            // 
            this.utpReset.Controls.Add(this.tblProject);
            resources.ApplyResources(this.utpReset, "utpReset");
            this.utpReset.Name = "utpReset";
            // 
            // tblProject
            // 
            resources.ApplyResources(this.tblProject, "tblProject");
            this.tblProject.Controls.Add(this.pnlChangeDatabaseMessage, 1, 7);
            this.tblProject.Controls.Add(this.pnlDefaultMessage, 1, 4);
            this.tblProject.Controls.Add(this.pnlOptions, 1, 3);
            this.tblProject.Controls.Add(this.pnlDb, 1, 6);
            this.tblProject.Controls.Add(this.pnlResetDbAndOptions, 1, 1);
            this.tblProject.Name = "tblProject";
            // 
            // pnlChangeDatabaseMessage
            // 
            this.pnlChangeDatabaseMessage.Controls.Add(this.m_gbxChangeDatabaseMessage);
            resources.ApplyResources(this.pnlChangeDatabaseMessage, "pnlChangeDatabaseMessage");
            this.pnlChangeDatabaseMessage.Name = "pnlChangeDatabaseMessage";
            // 
            // m_gbxChangeDatabaseMessage
            // 
            this.m_gbxChangeDatabaseMessage.Controls.Add(this.m_txtChangeDatabaseMessage);
            resources.ApplyResources(this.m_gbxChangeDatabaseMessage, "m_gbxChangeDatabaseMessage");
            this.m_gbxChangeDatabaseMessage.Name = "m_gbxChangeDatabaseMessage";
            // 
            // m_txtChangeDatabaseMessage
            // 
            resources.ApplyResources(this.m_txtChangeDatabaseMessage, "m_txtChangeDatabaseMessage");
            this.m_txtChangeDatabaseMessage.Name = "m_txtChangeDatabaseMessage";
            this.m_txtChangeDatabaseMessage.ReadOnly = true;
            this.m_txtChangeDatabaseMessage.TabStop = false;
            // 
            // pnlDefaultMessage
            // 
            this.pnlDefaultMessage.Controls.Add(this.m_gbxDefaultMessage);
            resources.ApplyResources(this.pnlDefaultMessage, "pnlDefaultMessage");
            this.pnlDefaultMessage.Name = "pnlDefaultMessage";
            // 
            // m_gbxDefaultMessage
            // 
            this.m_gbxDefaultMessage.Controls.Add(this.DefaultMessage);
            resources.ApplyResources(this.m_gbxDefaultMessage, "m_gbxDefaultMessage");
            this.m_gbxDefaultMessage.Name = "m_gbxDefaultMessage";
            // 
            // DefaultMessage
            // 
            resources.ApplyResources(this.DefaultMessage, "DefaultMessage");
            this.DefaultMessage.Name = "DefaultMessage";
            this.DefaultMessage.ReadOnly = true;
            this.DefaultMessage.TabStop = false;
            // 
            // pnlOptions
            // 
            this.pnlOptions.Controls.Add(this.lblResetIni);
            this.pnlOptions.Controls.Add(this.cmdResetOptions);
            resources.ApplyResources(this.pnlOptions, "pnlOptions");
            this.pnlOptions.Name = "pnlOptions";
            // 
            // lblResetIni
            // 
            resources.ApplyResources(this.lblResetIni, "lblResetIni");
            this.lblResetIni.Name = "lblResetIni";
            // 
            // cmdResetOptions
            // 
            resources.ApplyResources(this.cmdResetOptions, "cmdResetOptions");
            this.cmdResetOptions.Name = "cmdResetOptions";
            this.cmdResetOptions.UseVisualStyleBackColor = true;
            this.cmdResetOptions.Click += new System.EventHandler(this.OnClickResetOptions);
            // 
            // pnlDb
            // 
            this.pnlDb.Controls.Add(this.lblDB);
            this.pnlDb.Controls.Add(this.cmdClearDB);
            resources.ApplyResources(this.pnlDb, "pnlDb");
            this.pnlDb.Name = "pnlDb";
            // 
            // lblDB
            // 
            resources.ApplyResources(this.lblDB, "lblDB");
            this.lblDB.Name = "lblDB";
            // 
            // cmdClearDB
            // 
            resources.ApplyResources(this.cmdClearDB, "cmdClearDB");
            this.cmdClearDB.Name = "cmdClearDB";
            this.cmdClearDB.UseVisualStyleBackColor = true;
            this.cmdClearDB.Click += new System.EventHandler(this.OnClickResetDB);
            // 
            // pnlResetDbAndOptions
            // 
            this.pnlResetDbAndOptions.Controls.Add(this.lblReset);
            this.pnlResetDbAndOptions.Controls.Add(this.cmdResetAll);
            resources.ApplyResources(this.pnlResetDbAndOptions, "pnlResetDbAndOptions");
            this.pnlResetDbAndOptions.Name = "pnlResetDbAndOptions";
            // 
            // lblReset
            // 
            resources.ApplyResources(this.lblReset, "lblReset");
            this.lblReset.Name = "lblReset";
            // 
            // cmdResetAll
            // 
            resources.ApplyResources(this.cmdResetAll, "cmdResetAll");
            this.cmdResetAll.Name = "cmdResetAll";
            this.cmdResetAll.UseVisualStyleBackColor = true;
            this.cmdResetAll.Click += new System.EventHandler(this.OnClickResetDBAndOptions);
            // 
            // fdlgOpenPhoto
            // 
            this.fdlgOpenPhoto.FileName = "dialogOpenPhoto";
            // 
            // utcExample
            // 
            this.utcExample.Controls.Add(this.ultraTabSharedControlsPage1);
            this.utcExample.Controls.Add(this.utpGrundeinstellungen);
            this.utcExample.Controls.Add(this.utpProjektroot);
            this.utcExample.Controls.Add(this.utpBenutzerdaten);
            this.utcExample.Controls.Add(this.utpReset);
            resources.ApplyResources(this.utcExample, "utcExample");
            this.utcExample.Name = "utcExample";
            this.utcExample.SharedControlsPage = this.ultraTabSharedControlsPage1;
            this.utcExample.TabButtonStyle = Infragistics.Win.UIElementButtonStyle.ControlPanel;
            ultraTab8.TabPage = this.utpGrundeinstellungen;
            resources.ApplyResources(ultraTab8, "ultraTab8");
            ultraTab8.ForceApplyResources = "";
            ultraTab9.TabPage = this.utpProjektroot;
            resources.ApplyResources(ultraTab9, "ultraTab9");
            ultraTab9.ForceApplyResources = "";
            ultraTab10.TabPage = this.utpBenutzerdaten;
            resources.ApplyResources(ultraTab10, "ultraTab10");
            ultraTab10.ForceApplyResources = "";
            ultraTab11.TabPage = this.utpReset;
            resources.ApplyResources(ultraTab11, "ultraTab11");
            ultraTab11.ForceApplyResources = "";
            this.utcExample.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab8,
            ultraTab9,
            ultraTab10,
            ultraTab11});
            this.utcExample.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2010;
            // 
            // ultraTabSharedControlsPage1
            // 
            resources.ApplyResources(this.ultraTabSharedControlsPage1, "ultraTabSharedControlsPage1");
            this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.cmdHelp);
            this.pnlBottom.Controls.Add(this.cmdCancel);
            this.pnlBottom.Controls.Add(this.cmdOk);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // cmdHelp
            // 
            resources.ApplyResources(this.cmdHelp, "cmdHelp");
            this.cmdHelp.Image = Images.help;
            this.cmdHelp.Name = "cmdHelp";
            this.cmdHelp.UseVisualStyleBackColor = true;
            this.cmdHelp.Click += new System.EventHandler(this.OnClickHelp);
            // 
            // cmdCancel
            // 
            resources.ApplyResources(this.cmdCancel, "cmdCancel");
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            // 
            // cmdOk
            // 
            resources.ApplyResources(this.cmdOk, "cmdOk");
            this.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.cmdOk.Name = "cmdOk";
            this.cmdOk.UseVisualStyleBackColor = true;
            this.cmdOk.Click += new System.EventHandler(this.OnClickOK);
            // 
            // tblTabGrundeinstellungen
            // 
            resources.ApplyResources(this.tblTabGrundeinstellungen, "tblTabGrundeinstellungen");
            this.tblTabGrundeinstellungen.Name = "tblTabGrundeinstellungen";
            // 
            // SIunitsystemsource
            // 
            this.SIunitsystemsource.DataSource = typeof(QuareTix.PV.Main.Units.UnitSystem);
            // 
            // m_chkCalculateYieldLossDueToShading
            // 
            resources.ApplyResources(this.m_chkCalculateYieldLossDueToShading, "m_chkCalculateYieldLossDueToShading");
            this.m_chkCalculateYieldLossDueToShading.Checked = true;
            this.m_chkCalculateYieldLossDueToShading.CheckState = System.Windows.Forms.CheckState.Checked;
            this.tblGrundskalierung.SetColumnSpan(this.m_chkCalculateYieldLossDueToShading, 2);
            this.m_chkCalculateYieldLossDueToShading.Name = "m_chkCalculateYieldLossDueToShading";
            this.m_chkCalculateYieldLossDueToShading.UseVisualStyleBackColor = true;
            // 
            // FormSettings
            // 
            this.AcceptButton = this.cmdOk;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.CancelButton = this.cmdCancel;
            this.Controls.Add(this.utcExample);
            this.Controls.Add(this.pnlBottom);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "FormSettings";
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.OnHelpRequest);
            this.utpGrundeinstellungen.ResumeLayout(false);
            this.tblGrundeinstellungen.ResumeLayout(false);
            this.tblBenutzerdaten.ResumeLayout(false);
            this.tblBenutzerdaten.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtMail)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtFax)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtFon)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtLand)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtAdresse2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtAdresse1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtAnsprechpartner)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtUnternehmen)).EndInit();
            this.pnlPhotoBottom.ResumeLayout(false);
            this.utpProjektroot.ResumeLayout(false);
            this.tblGrundskalierung.ResumeLayout(false);
            this.tblGrundskalierung.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_txtSearchPath)).EndInit();
            this.utpReset.ResumeLayout(false);
            this.tblProject.ResumeLayout(false);
            this.pnlChangeDatabaseMessage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_gbxChangeDatabaseMessage)).EndInit();
            this.m_gbxChangeDatabaseMessage.ResumeLayout(false);
            this.pnlDefaultMessage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_gbxDefaultMessage)).EndInit();
            this.m_gbxDefaultMessage.ResumeLayout(false);
            this.pnlOptions.ResumeLayout(false);
            this.pnlOptions.PerformLayout();
            this.pnlDb.ResumeLayout(false);
            this.pnlDb.PerformLayout();
            this.pnlResetDbAndOptions.ResumeLayout(false);
            this.pnlResetDbAndOptions.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.utcExample)).EndInit();
            this.utcExample.ResumeLayout(false);
            this.pnlBottom.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.SIunitsystemsource)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion Method InitializeComponent
        #endregion InitializeComponent

        #region variables
        /// <summary>
        /// Path of the current photo; empty means no photo. Open, clear and drag-and-drop set it,
        /// LoadPhoto may replace it with an absolute path, and OnClickOK saves it.
        /// </summary>
        private string m_strPhotoFile = string.Empty;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl utpProjektroot;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl utpReset;
        private System.Windows.Forms.TableLayoutPanel tblProject;
        private System.Windows.Forms.Panel pnlOptions;
        private System.Windows.Forms.Button cmdResetOptions;
        private System.Windows.Forms.Panel pnlResetDbAndOptions;
        private System.Windows.Forms.Button cmdResetAll;
        private System.Windows.Forms.Panel pnlDb;
        private System.Windows.Forms.Button cmdClearDB;
        private System.Windows.Forms.Panel pnlDefaultMessage;
        private System.Windows.Forms.Panel pnlChangeDatabaseMessage;
        private System.Windows.Forms.Label lblDB;
        private System.Windows.Forms.Label lblReset;
        private System.Windows.Forms.Label lblResetIni;
        private Infragistics.Win.Misc.UltraGroupBox m_gbxDefaultMessage;
        private System.Windows.Forms.RichTextBox DefaultMessage;
        private Infragistics.Win.Misc.UltraGroupBox m_gbxChangeDatabaseMessage;
        private System.Windows.Forms.RichTextBox m_txtChangeDatabaseMessage;
        #endregion variables
    }
    #endregion FormSettings
}
