/*
 * Runs a two-page selection dialog. The first page hosts an inverter-configuration picker, which
 * is created once in the constructor. The second page hosts a configuration picker built from that
 * page's selection. Moving between pages swaps the single child of EigeneVerschaltungPage, and the
 * current page is found by comparing that child's Tag with ImageBatterieInvConfigPath. On the
 * first page the OK button acts as Next. On the second page it passes the original model and the
 * chosen configuration to the presenter's LeaveDialog and closes with DialogResult.OK. The child
 * controls call back through the FoundElements, GoToNextPage and CloseDialog delegates.
 */
#region using directives

using System;
using System.Windows.Forms;
using System.Linq;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.ProgramConfiguration;

using System.IO;

using Infragistics.Win;
using Infragistics.Win.Misc;

using System.Drawing;


#endregion

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// dialog used to create or edit string-parallel associtation configurations
    /// </summary>
    public class FormClusterkonfig : Form
    {
        #region members

        /// <summary>
        /// Model passed to the constructor, handed unchanged to LeaveDialog as the old value next
        /// to the new selection.
        /// </summary>
        private readonly ClusterkonfigurationModel _oldConfig;

        /// <summary>
        /// Null until the first move to page two; it is rebuilt only when the inverter selection no
        /// longer matches it. The key and OK handlers use it only while page two is shown, so it is
        /// set by then.
        /// </summary>
        private ucBatterieAuswahl _ucConfigurationSelection;
        private readonly IClustersPresenter _clustersPresenter;
        /// <summary>
        /// Kept for the dialog's lifetime, so an inverter selection survives going back and forth.
        /// </summary>
        private readonly ucBatteriewechselrichterAuswahl _ucInverterConfigurationSelection;

        private System.ComponentModel.IContainer components = null;
        private TableLayoutPanel tableLayoutPanelMain;
        private Panel panelButtons;
        private Button cancelButton;
        private Button okButton;
        private TableLayoutPanel tableLayoutPanelContent;
        private Panel EigeneVerschaltungPage;
        private Button hilfeKnopf;
        private Panel headerPanel;
        private UltraButton configurationButton;
        private UltraButton inverterConfigurationButton;
        private UltraButton volgendeButton;
        private UltraButton zurueckButton;
        private ToolTip toolTip;
        #endregion   
  
        /// <summary>
        /// ctor
        /// </summary>
        /// <param name="clustersPresenter"></param>
        /// <param name="aVerschaltung"></param>
        public FormClusterkonfig(IClustersPresenter clustersPresenter, ClusterkonfigurationModel aVerschaltung)
        {
            //initialize
            InitializeComponent();
            // Runs after InitializeComponent, because the controls it configures must already
            // exist.
            GuiConfig.Instance.ConfigureControls(this);
            _clustersPresenter = clustersPresenter;
            Verschaltung = aVerschaltung;
            // Same reference as Verschaltung at construction; Verschaltung is settable and may
            // later differ.
            _oldConfig = aVerschaltung;

            VisibleToleranz = ProgramConfiguration.IniObj.Instance.IsToleranz;
       
            // Lets the form's KeyUp see keys before the focused child, so FormClusterkonfigKeyUp
            // can forward them to the active page.
            KeyPreview = true;

            //fill image items
            foreach (UltraButton button in GuiConfig.GetAllControls(headerPanel).OfType<UltraButton>())
            {
                button.Height = 50;
            }
            // Loads the base image plus the optional _ch and _ro variants that
            // ChangeSelectedOption swaps between.
            SetImage(inverterConfigurationButton, ConfigInfo.ImageBatterieInvConfigPath);
            SetImage(configurationButton, ConfigInfo.ImageBatterieConfigPath);

            //disable ok button
            okButton.Enabled = false;

            // fill panel
            _ucInverterConfigurationSelection = new ucBatteriewechselrichterAuswahl(new StringcombinerproviderMock()) { GoToNextPage = GoToNextPage, FoundElements = FoundElements };
            // Must follow the creation above, because it reads InverterConfigSelected; it also
            // overwrites the okButton.Enabled value set a few lines earlier.
            InverterConfigurationSelectionOnClick(null, null);
        }

        public ClusterkonfigurationModel Verschaltung { get; set; }

        public bool VisibleToleranz { get; set; }

        /// <summary>
        /// closes the dialog from the configuration selection
        /// </summary>
        private void OnCloseDialog()
        {
            // Routes the child's close request through the OK logic, so the presenter is called
            // only when a configuration is selected.
            okButton_see(null, null);
        }

        /// <summary>
        /// configuration foundt, enable ok button
        /// </summary>
        private void FoundElements()
        {
            // Shared callback for both pickers; only these callbacks and page switches turn OK on.
            okButton.Enabled = true;
        }

        /// <summary>
        /// show help dialog using f1 key
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="hlpevent"></param>
        private void FormClusterkonfigHelpRequested(object sender, HelpEventArgs hlpevent)
        {
            new ConfigController().ShowHelp(HelpIDs.BatterieInvKonfigurationWaehlen);
        }

        /// <summary>
        /// switch to the configuration page
        /// </summary>
        private void GoToNextPage()
        {
            ConfigurationSelectionOnClick(null, null);
        }

        /// <summary>
        /// switch the image of the selected option
        /// </summary>
        /// <param name="tag"></param>
        private void ChangeSelectedOption(string tag)
        {
            //get all option buttons and set non selected
            foreach (UltraButton button in headerPanel.Controls.OfType<UltraButton>())
            {
                // ImageBackgroundDisabled serves as a stash for a selected button's normal image.
                // This first step restores any previously selected button before the matching one
                // is marked. Example: going to page two restores the inverter button and gives the
                // configuration button its pressed image.
                if (button.Appearance.ImageBackgroundDisabled != null)
                {
                    button.Appearance.Image = button.Appearance.ImageBackgroundDisabled;
                    button.Appearance.ImageBackgroundDisabled = null;
                    button.UseHotTracking = DefaultableBoolean.True;
                }
                //skip non selected buttons
                if (!button.Tag.ToString().Equals(tag))
                    continue;

                //swap images and disable hot tracking
                button.Appearance.ImageBackgroundDisabled = (Image)button.Appearance.Image;
                // If SetImage found no _ro file, PressedAppearance.Image is unset, and the
                // selected button shows that instead.
                button.Appearance.Image = button.PressedAppearance.Image;
                // Hot tracking is off while selected, so hovering cannot replace the pressed look.
                button.UseHotTracking = DefaultableBoolean.False;
            }
        }

        /// <summary>
        /// set image for a given button
        /// </summary>
        /// <param name="button">button</param>
        /// <param name="filename">image path</param>
        private void SetImage(UltraButtonBase button, string filename)
        {
            // open image
            FileInfo fileInfo = new FileInfo(filename);

            // get file parameters
            string extension = fileInfo.Extension;

            //create image for the configuration button
            if (File.Exists(filename))
            {
                button.Appearance.Image = new Bitmap(filename);
            }

            //store hot track image
            string filenname = filename.Replace(extension, "_ch" + extension);
            // Variant names are made by text replacement: "cfg.png" becomes "cfg_ch.png" and
            // "cfg_ro.png". A missing file is skipped and leaves that appearance image as it was.
            if (File.Exists(filenname))
            {
                button.HotTrackAppearance.Image = new Bitmap(filenname);
            }
            //store pressed image
            filenname = filename.Replace(extension, "_ro" + extension);
            if (File.Exists(filenname))
            {
                button.PressedAppearance.Image = new Bitmap(filenname);
            }
        }

        private void FormClusterkonfigKeyUp(object sender, KeyEventArgs e)
        {
            // Page detection relies on the hosted control's Tag; the key event goes only to the
            // picker currently shown.
            if (EigeneVerschaltungPage.Controls[0].Tag.ToString() == ProgramConfiguration.ConfigInfo.ImageBatterieInvConfigPath)
            {
                //call keyup for inverter configuration selection
                _ucInverterConfigurationSelection.VerschaltungsAuswahlKeyUp(e);
            }
            else
            {
                //call keyup for configuration selection
                _ucConfigurationSelection.VerschaltungsAuswahlKeyUp(e);
            }
        }

        /// <summary>
        /// back button click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void zurueckButton_see(object sender, EventArgs e)
        {
            InverterConfigurationSelectionOnClick(null, null);
        }

        /// <summary>
        /// next button click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void volgendeButton_see(object sender, EventArgs e)
        {
            // Goes through the same guard, so Next does nothing until an inverter configuration is
            // selected.
            ConfigurationSelectionOnClick(null, null);
        }

        /// <summary>
        /// ok button click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void okButton_see(object sender, EventArgs e)
        {
            // On page one, OK behaves as Next.
            if (EigeneVerschaltungPage.Controls[0].Tag.ToString() == ProgramConfiguration.ConfigInfo.ImageBatterieInvConfigPath)
            {
                ConfigurationSelectionOnClick(null, null);
                // Overrides whatever ConfigurationSelectionOnClick set, so page two starts with OK
                // disabled until its picker calls FoundElements again.
                okButton.Enabled = false;
            }
            else
            {
                // Without a selection the dialog stays open and nothing is reported.
                if (!_ucConfigurationSelection.ConfigSelected)
                {
                    return;
                }
                _clustersPresenter.LeaveDialog(_oldConfig, _ucConfigurationSelection.SelectedConfig);
                // okButton has no DialogResult of its own, so the result is set here before Close.
                DialogResult = DialogResult.OK;
                Close();
            }
        }

        /// <summary>
        /// help button click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void hilfeKnopf_see(object sender, EventArgs e)
        {
            // Raises the dialog before the help window opens.
            this.BringToFront();
            new ConfigController().ShowHelp(HelpIDs.BatterieInvKonfigurationWaehlen);
        }

        /// <summary>
        /// create or show the configuration panel
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ConfigurationSelectionOnClick(object sender, EventArgs e)
        {
            // Page two is reachable only after an inverter configuration is chosen; otherwise the
            // click is ignored and the page stays.
            if (!_ucInverterConfigurationSelection.InverterConfigSelected)
            {
                return;
            }
            //create new panel if it is not created or a different wechselrichter config was selected
            if (_ucConfigurationSelection != null)
            {
                //enable ok button if string was selected
                okButton.Enabled = _ucConfigurationSelection.ConfigSelected;
                if (_ucConfigurationSelection.ConfigSelected)
                {
                    // The existing picker is replaced when the selected inverter list's count or
                    // first WRType.Name differs from what it was built with. Example: it was built
                    // for 2 entries and 3 are now selected, so it is rebuilt and OK is disabled. A
                    // picker without a selection is reused even if the inverter selection changed.
                    if (_ucInverterConfigurationSelection.SelectedInvConfig.Count != _ucConfigurationSelection.InverterConfig.Count ||
                        _ucInverterConfigurationSelection.SelectedInvConfig.First().WRType.Name != _ucConfigurationSelection.SelectedConfig.First().WRType.Name)
                    {
                        _ucConfigurationSelection = new ucBatterieAuswahl(new StringcombinerproviderMock(), _ucInverterConfigurationSelection.SelectedInvConfig, Verschaltung);
                        okButton.Enabled = false;
                    }
                }
            }
            else
            {
                _ucConfigurationSelection = new ucBatterieAuswahl(new StringcombinerproviderMock(), _ucInverterConfigurationSelection.SelectedInvConfig, Verschaltung);
                okButton.Enabled = false;
            }
            // Assigned on every visit, since the picker may have just been replaced.
            _ucConfigurationSelection.FoundElements = FoundElements;
            // Clear detaches the previous page without disposing it; the field still holds it for
            // reuse.
            EigeneVerschaltungPage.Controls.Clear();
            EigeneVerschaltungPage.Controls.Add(_ucConfigurationSelection);
            zurueckButton.Enabled = true;
            volgendeButton.Enabled = false;

            ChangeSelectedOption(ProgramConfiguration.ConfigInfo.ImageBatterieConfigPath);
            // The OK caption switches between the finish label here and the next label on page
            // one.
            okButton.Text = ProgramConfiguration.ConfigInfo.okButtonName;
            _ucConfigurationSelection.CloseDialog = OnCloseDialog;
        }

        /// <summary>
        /// create new inverter configuration panel
        /// </summary>
        private void InverterConfigurationSelectionOnClick(object sender, EventArgs e)
        {
            // On page one OK works as Next, so it is enabled exactly when an inverter
            // configuration exists.
            okButton.Enabled = _ucInverterConfigurationSelection.InverterConfigSelected;
            EigeneVerschaltungPage.Controls.Clear();
            EigeneVerschaltungPage.Controls.Add(_ucInverterConfigurationSelection);
            zurueckButton.Enabled = false;
            volgendeButton.Enabled = true;

            // Marks the inverter header button as selected via its Tag, which InitializeComponent
            // set to this same path.
            ChangeSelectedOption(ProgramConfiguration.ConfigInfo.ImageBatterieInvConfigPath);
            okButton.Text = ProgramConfiguration.ConfigInfo.volgendButtonName;
        }

        protected override void Dispose(bool disposing)
        {
            // components owns the tool tip created in InitializeComponent.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The Tags of the two configuration header buttons are the image paths that
        /// ChangeSelectedOption matches. The back and next buttons carry "back" and "next", which
        /// never match, so they are never marked as selected.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormClusterkonfig));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.hilfeKnopf = new System.Windows.Forms.Button();
            this.cancelButton = new System.Windows.Forms.Button();
            this.okButton = new System.Windows.Forms.Button();
            this.tableLayoutPanelContent = new System.Windows.Forms.TableLayoutPanel();
            this.EigeneVerschaltungPage = new System.Windows.Forms.Panel();
            this.headerPanel = new System.Windows.Forms.Panel();
            this.configurationButton = new Infragistics.Win.Misc.UltraButton();
            this.inverterConfigurationButton = new Infragistics.Win.Misc.UltraButton();
            this.volgendeButton = new Infragistics.Win.Misc.UltraButton();
            this.zurueckButton = new Infragistics.Win.Misc.UltraButton();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.tableLayoutPanelMain.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.tableLayoutPanelContent.SuspendLayout();
            this.headerPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanelMain
            // 
            this.tableLayoutPanelMain.AllowDrop = true;
            this.tableLayoutPanelMain.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.panelButtons, 0, 1);
            this.tableLayoutPanelMain.Controls.Add(this.tableLayoutPanelContent, 0, 0);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // panelButtons
            // 
            this.panelButtons.Controls.Add(this.hilfeKnopf);
            this.panelButtons.Controls.Add(this.cancelButton);
            this.panelButtons.Controls.Add(this.okButton);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";
            // 
            // hilfeKnopf
            // 
            resources.ApplyResources(this.hilfeKnopf, "hilfeKnopf");
            this.hilfeKnopf.Image = Images.help;
            this.hilfeKnopf.Name = "hilfeKnopf";
            this.hilfeKnopf.UseVisualStyleBackColor = true;
            this.hilfeKnopf.Click += new System.EventHandler(this.hilfeKnopf_see);
            // 
            // cancelButton
            // 
            resources.ApplyResources(this.cancelButton, "cancelButton");
            this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.UseVisualStyleBackColor = true;
            // 
            // okButton
            // 
            resources.ApplyResources(this.okButton, "okButton");
            this.okButton.Name = "okButton";
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += new System.EventHandler(this.okButton_see);
            // 
            // tableLayoutPanelContent
            // 
            resources.ApplyResources(this.tableLayoutPanelContent, "tableLayoutPanelContent");
            this.tableLayoutPanelContent.Controls.Add(this.EigeneVerschaltungPage, 0, 0);
            this.tableLayoutPanelContent.Name = "tableLayoutPanelContent";
            // 
            // EigeneVerschaltungPage
            // 
            resources.ApplyResources(this.EigeneVerschaltungPage, "EigeneVerschaltungPage");
            this.EigeneVerschaltungPage.CausesValidation = false;
            this.EigeneVerschaltungPage.Name = "EigeneVerschaltungPage";
            // 
            // headerPanel
            // 
            this.headerPanel.BackgroundImage = Images.HeaderImage;
            this.headerPanel.Controls.Add(this.configurationButton);
            this.headerPanel.Controls.Add(this.inverterConfigurationButton);
            this.headerPanel.Controls.Add(this.volgendeButton);
            this.headerPanel.Controls.Add(this.zurueckButton);
            resources.ApplyResources(this.headerPanel, "headerPanel");
            this.headerPanel.Name = "headerPanel";
            // 
            // configurationButton
            // 
            appearance1.BackColor = System.Drawing.Color.Transparent;
            appearance1.BackColor2 = System.Drawing.Color.Transparent;
            appearance1.BackColorAlpha = Infragistics.Win.Alpha.Transparent;
            appearance1.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            this.configurationButton.Appearance = appearance1;
            this.configurationButton.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            this.configurationButton.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance2.BorderColor = System.Drawing.Color.Transparent;
            this.configurationButton.HotTrackAppearance = appearance2;
            this.configurationButton.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.configurationButton, "configurationButton");
            this.configurationButton.Name = "configurationButton";
            appearance3.BorderColor = System.Drawing.Color.Transparent;
            this.configurationButton.PressedAppearance = appearance3;
            this.configurationButton.ShowFocusRect = false;
            this.configurationButton.ShowOutline = false;
            this.configurationButton.Tag = ProgramConfiguration.ConfigInfo.ImageBatterieConfigPath;
            this.toolTip.SetToolTip(this.configurationButton, resources.GetString("configurationButton.ToolTip"));
            this.configurationButton.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.configurationButton.Click += new System.EventHandler(this.ConfigurationSelectionOnClick);
            // 
            // inverterConfigurationButton
            // 
            appearance4.BackColor = System.Drawing.Color.Transparent;
            appearance4.BackColor2 = System.Drawing.Color.Transparent;
            appearance4.BackColorAlpha = Infragistics.Win.Alpha.Transparent;
            appearance4.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            this.inverterConfigurationButton.Appearance = appearance4;
            this.inverterConfigurationButton.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            this.inverterConfigurationButton.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance5.BorderColor = System.Drawing.Color.Transparent;
            this.inverterConfigurationButton.HotTrackAppearance = appearance5;
            this.inverterConfigurationButton.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.inverterConfigurationButton, "inverterConfigurationButton");
            this.inverterConfigurationButton.Name = "inverterConfigurationButton";
            appearance6.BorderColor = System.Drawing.Color.Transparent;
            this.inverterConfigurationButton.PressedAppearance = appearance6;
            this.inverterConfigurationButton.ShowFocusRect = false;
            this.inverterConfigurationButton.ShowOutline = false;
            this.inverterConfigurationButton.Tag = ProgramConfiguration.ConfigInfo.ImageBatterieInvConfigPath;
            this.toolTip.SetToolTip(this.inverterConfigurationButton, resources.GetString("inverterConfigurationButton.ToolTip"));
            this.inverterConfigurationButton.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.inverterConfigurationButton.Click += new System.EventHandler(this.InverterConfigurationSelectionOnClick);
            // 
            // volgendeButton
            // 
            appearance7.BackColor = System.Drawing.Color.Transparent;
            appearance7.Image = Images.weiter;
            appearance7.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            this.volgendeButton.Appearance = appearance7;
            this.volgendeButton.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            this.volgendeButton.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance8.BorderColor = System.Drawing.Color.Transparent;
            appearance8.Image = Images.weiter_ro;
            this.volgendeButton.HotTrackAppearance = appearance8;
            this.volgendeButton.ImageSize = new System.Drawing.Size(23, 23);
            resources.ApplyResources(this.volgendeButton, "volgendeButton");
            this.volgendeButton.Name = "volgendeButton";
            appearance9.BorderColor = System.Drawing.Color.Transparent;
            appearance9.Image = Images.weiter_ch;
            this.volgendeButton.PressedAppearance = appearance9;
            this.volgendeButton.ShowFocusRect = false;
            this.volgendeButton.ShowOutline = false;
            this.volgendeButton.Tag = "next";
            this.toolTip.SetToolTip(this.volgendeButton, resources.GetString("volgendeButton.ToolTip"));
            this.volgendeButton.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.volgendeButton.Click += new System.EventHandler(this.volgendeButton_see);
            // 
            // zurueckButton
            // 
            appearance10.BackColor = System.Drawing.Color.Transparent;
            appearance10.BackColor2 = System.Drawing.Color.Transparent;
            appearance10.BackColorAlpha = Infragistics.Win.Alpha.Transparent;
            appearance10.Image = Images.zurueck;
            appearance10.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            this.zurueckButton.Appearance = appearance10;
            this.zurueckButton.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            this.zurueckButton.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance11.BorderColor = System.Drawing.Color.Transparent;
            appearance11.Image = Images.zurueck_ro;
            this.zurueckButton.HotTrackAppearance = appearance11;
            this.zurueckButton.ImageSize = new System.Drawing.Size(23, 23);
            resources.ApplyResources(this.zurueckButton, "zurueckButton");
            this.zurueckButton.Name = "zurueckButton";
            appearance12.BorderColor = System.Drawing.Color.Transparent;
            appearance12.Image = Images.zurueck_ch;
            this.zurueckButton.PressedAppearance = appearance12;
            this.zurueckButton.ShowFocusRect = false;
            this.zurueckButton.ShowOutline = false;
            this.zurueckButton.Tag = "back";
            this.toolTip.SetToolTip(this.zurueckButton, resources.GetString("zurueckButton.ToolTip"));
            this.zurueckButton.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.zurueckButton.Click += new System.EventHandler(this.zurueckButton_see);
            // 
            // FormClusterkonfig
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.Controls.Add(this.headerPanel);
            this.Name = "FormClusterkonfig";
            this.ShowIcon = false;
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.FormClusterkonfigHelpRequested);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.FormClusterkonfigKeyUp);
            this.tableLayoutPanelMain.ResumeLayout(false);
            this.panelButtons.ResumeLayout(false);
            this.tableLayoutPanelContent.ResumeLayout(false);
            this.headerPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
