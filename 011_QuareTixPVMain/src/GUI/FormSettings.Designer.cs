namespace QuareTix.PV.Main.GUI
{
    #region  FormSettings
    partial class FormSettings
    {
        #region Components
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        #region TableLayoutPanel
        #region TableLayoutPanel_Dachneigung
        private System.Windows.Forms.TableLayoutPanel tblGrundeinstellungen;
        private System.Windows.Forms.TableLayoutPanel tblBenutzerdaten;
        private System.Windows.Forms.Label lblPostleitzahl;
        private System.Windows.Forms.Label lblOrt;
        private System.Windows.Forms.Label lblAdresse1;
        private System.Windows.Forms.Label lblAdresse2;
        private System.Windows.Forms.Label lblLand;
        private System.Windows.Forms.Label lblTelefon;
        private System.Windows.Forms.Label lblTelefax;
        private System.Windows.Forms.Label lblBildpfad;
        private System.Windows.Forms.Button cmdClearPhoto;
        private System.Windows.Forms.Button cmdOpenPhoto;
        #endregion TableLayoutPanel_Dachneigung

        #endregion TableLayoutPanel
        #endregion Components
        #region Controls

        private System.Windows.Forms.OpenFileDialog fdlgOpenPhoto;

        private Infragistics.Win.UltraWinTabControl.UltraTabControl utcExample;
        private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl utpGrundeinstellungen;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl utpBenutzerdaten;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button cmdOk;
        private System.Windows.Forms.Button cmdCancel;
        private System.Windows.Forms.TableLayoutPanel tblGrundskalierung;
        private System.Windows.Forms.Label lblGrundskalierung;
        private System.Windows.Forms.Button cmdDirectoryDialog;
        private System.Windows.Forms.FolderBrowserDialog fbsDirectoryDialog;
        #endregion Controls

        #region Constants
        #endregion Constants
        #region Fields
        #region DataSource

        private System.Windows.Forms.BindingSource SIunitsystemsource;

        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_txtAnsprechpartner;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_txtMail;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_txtFax;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_txtFon;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_txtLand;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_txtAdresse2;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_txtAdresse1;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_txtUnternehmen;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor m_txtSearchPath;

        private Infragistics.Win.UltraWinEditors.UltraPictureBox upbPhoto;

        #endregion DataSource

        private readonly ucRegionalSettings ucRegionalSettings1;

        private System.Windows.Forms.Panel pnlPhotoBottom;

        private System.Windows.Forms.Button cmdHelp;

        private System.Windows.Forms.TableLayoutPanel tblTabGrundeinstellungen;
        private System.Windows.Forms.CheckBox chkChangePage;
        private System.Windows.Forms.CheckBox chkAbortMessage;
        private System.Windows.Forms.CheckBox chkOfflineUpdate;
        private System.Windows.Forms.CheckBox chkHourlyResults;
        private System.Windows.Forms.CheckBox m_chkCalculateYieldLossDueToShading;

        #region UserControl
        #endregion UserControl
        #endregion Fields
    }
    #endregion FormSettings
}
