/*
 * Shows a dialog whose four tabs hold program info, system info and two kinds of registration
 * data, all filled from an IInfoPresenter. SetPresenter is the entry point: it stores the
 * presenter and chooses which registration tab is visible. It then runs InitFormInfo and
 * SetRegistrationValues, which read the presenter to fill labels, the file list and the text
 * boxes. Button and link handlers pass user actions back to the presenter or open paths and URLs.
 * cmdInfo_Click joins the file list and the system text into a mail addressed to the company
 * email.
 */
namespace QuareTix.Common.Forms
{
    using QuareTix.Common.Forms.Properties;
    using QuareTix.Common.Helper;
    using Infragistics.Win;
    using Infragistics.Win.FormattedLinkLabel;
    using Infragistics.Win.UltraWinScrollBar;
    using Infragistics.Win.UltraWinTabControl;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.IO;
    using System.Text;
    using System.Windows.Forms;
    using LinkClickedEventArgs = System.Windows.Forms.LinkClickedEventArgs;
    using LinkClickedEventHandler = System.Windows.Forms.LinkClickedEventHandler;

    public class FormInfo : Form, IInfoView
    {
        /// <summary>
        /// Indices into utcMain.Tabs, matching the order in which InitializeComponent adds the
        /// tabs; SetPresenter uses the raw values 2 and 3 for the last two.
        /// </summary>
        public const int ProgrammInfo = 0;
        public const int Registration = 2;
        public const int DelphiRegistration = 3;
        public const int SystemInfo = 1;
        /// <summary>
        /// Assigned only in SetPresenter and read by every handler and fill method, so it is null
        /// until SetPresenter runs.
        /// </summary>
        private IInfoPresenter _infoPresenter;
        private IContainer components;
        private TableLayoutPanel grdMain;
        private ListView lvFile;
        private TableLayoutPanel grdInfo;
        private Label lblInfo;
        private Label lblCopyr;
        private RichTextBox txtCompany;
        private Panel pnlButtons;
        private Button btnClose;
        private Button btnDatenlöschen;
        private Button btnOrderSchließen;
        private UltraTabControl utcMain;
        private UltraTabSharedControlsPage utcSharedControlsPage;
        private UltraTabPageControl tabPageInfo;
        private UltraTabPageControl tabPageSystem;
        private UltraTabPageControl tabPageRegistration;
        private TableLayoutPanel grdSystem;
        private TableLayoutPanel grdRegistration;
        private LinkLabel linkLabelLicense;
        private RichTextBox txtSystemInfo;
        private Button cmdInfo;
        private LinkLabel linkLabelOrder;
        private LinkLabel linkLabelOnlineShop;
        private Panel pnlLinks;
        private UltraFormattedLinkLabel txtCopy;
        private PictureBox picLogo;
        private PictureBox picCompany;
        private TableLayoutPanel grdLicense;
        private Label lblDemoName;
        private Label lblValueDemoName;
        private Label lblValueTime;
        private Label lblUserFirma;
        private Label lblDemoFirma;
        private Label lblUserName;
        private Label lblActivate;
        private Label lblDemoVersion;
        private Label lblValueUserFirma;
        private Label lblValueDemofirma;
        private Label lblValueUserName;
        private Label lblValueActivate;
        private Label lblValueDemoVersion;
        private Panel pnlRegistrationButtons;
        private Button btnAktivieren;
        private Button btnReg;
        private UltraTabPageControl tabPageDelphiRegistration;
        private TableLayoutPanel grdDelphiRegistration;
        private Panel pnlDelphiSpacer;
        private Panel pnlDelphiLinks;
        private LinkLabel linkLabelDelphiLicense;
        private TableLayoutPanel grdKopierschutz;
        private Panel pnlDelphiButtons;
        private Button btnRegistrierungAendern;
        private RichTextBox txtKopierschutz;

        /// <summary>
        /// ConfigureControls needs the controls that InitializeComponent creates; the font, color
        /// and border set after it override whatever it set on those same properties.
        /// </summary>
        public FormInfo()
        {
            this.components = null;
            this.InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
            this.lblInfo.Font = new Font(Resources.RS_FontName, 8f, FontStyle.Bold);
            this.lblInfo.ForeColor = Color.DimGray;
            this.txtCopy.BorderStyle = UIElementBorderStyle.None;
        }

        public void SetPresenter(IInfoPresenter infoPresenter)
        {
            // activeTab and kopierschutzIndex default to the Registration tab (2). When
            // DelphiRegistrationText is non-null, both move to tab 3 and tab 2 is hidden. For
            // example, ActiveTab 2 then selects tab 3 and shows it only if HasKopierschutz.
            // Otherwise tab 3 is hidden and HasKopierschutz decides whether tab 2 is shown.
            int activeTab = infoPresenter.ActiveTab;
            int kopierschutzIndex = 2;
            LicenseInfo registrationInfo = infoPresenter.RegistrationInfo;
            if (registrationInfo.DelphiRegistrationText != null)
            {
                kopierschutzIndex = 3;
                if (activeTab == 2)
                {
                    activeTab++;
                }
                this.utcMain.Tabs[2].Visible = false;
                this.linkLabelDelphiLicense.Visible = infoPresenter.HasLicenseAgreement;
            }
            else
            {
                this.utcMain.Tabs[3].Visible = false;
            }
            // Must be set before InitFormInfo and SetRegistrationValues, which both read the
            // presenter.
            this._infoPresenter = infoPresenter;
            this.linkLabelLicense.Visible = infoPresenter.HasLicenseAgreement;
            this.utcMain.Tabs[activeTab].Selected = true;
            this.utcMain.Tabs[kopierschutzIndex].Visible = infoPresenter.HasKopierschutz;
            this.InitFormInfo();
            this.SetRegistrationValues(registrationInfo);
        }

        private void btnAktivieren_Click(object sender, EventArgs e)
        {
            this._infoPresenter.Activate();
        }

        private void btnRegistrierungAendern_Click(object sender, EventArgs e)
        {
            // The text box is emptied before the presenter changes the registration;
            // btnOrderSchließen is also wired to this handler.
            this.txtKopierschutz.Clear();
            this._infoPresenter.ChangeRegistration();
        }

        private void btnRegistrierungLöschen_Click(object sender, EventArgs e)
        {
            this._infoPresenter.DeleteRegistration();
        }

        private void linkLabelLicense_Click(object sender, EventArgs e)
        {
            try
            {
                // The same handler serves both license links; any failure to start the path shows
                // the RS_PdfViewer message instead.
                Process.Start(this._infoPresenter.LicensePath);
            }
            catch (Exception)
            {
                MessageBox.Show(Resources.RS_PdfViewer);
            }
        }

        private void cmdInfo_Click(object sender, EventArgs e)
        {
            string subject = (Resources.RS_Systemkonfiguration + " " + this.ProductName);
            // The body is the tab-joined file list, then an HTML span and paragraph tag, then the
            // system text as plain text.
            string text = this.CreateMailBody() + "<span style=font-size:small;font-family:Verdana,Arial,Arial Black><p>" + this.txtSystemInfo.Text;
            MapiMailMessage message = new MapiMailMessage(subject, text);
            message.Recipients.Add(this._infoPresenter.CompanyInfo.Email);
            message.ShowDialog();
        }

        /// <summary>
        /// Every row starts with a tab and its subitems are joined by tabs, with no line break
        /// between rows. SubItems[0] holds the item's own text. Example: rows [A,1,x] and [B,2,y]
        /// give "\tA\t1\tx\tB\t2\ty".
        /// </summary>
        private string CreateMailBody()
        {
            string str = string.Empty;
            for (int i = 0; i < this.lvFile.Items.Count; i++)
            {
                ListViewItem item = this.lvFile.Items[i];
                str = str + "\t";
                for (int j = 0; j < item.SubItems.Count; j++)
                {
                    ListViewItem.ListViewSubItem subItem = item.SubItems[j];
                    string str2 = (j != 0) ? "\t" : string.Empty;
                    str = str + str2 + subItem.Text;
                }
            }
            return str;
        }

        private void CreateRegistrationInfoCompany()
        {
            ICompany companyInfo = this._infoPresenter.CompanyInfo;
            // The literal two-character sequence backslash-n in the name, address and web fields
            // becomes a real line break; phone, fax and email are used as they are. Each field
            // must be non-null for Replace to run. The blank entry separates the address from the
            // contact lines.
            string[] strArray = new string[] { companyInfo.Company.Replace(@"\n", Environment.NewLine), companyInfo.Address1.Replace(@"\n", Environment.NewLine), companyInfo.Address2.Replace(@"\n", Environment.NewLine), companyInfo.Address3.Replace(@"\n", Environment.NewLine), string.Empty, string.Format("{0} {1}", Resources.RS_Tel, companyInfo.Phone), string.Format("{0} {1}", Resources.RS_Fax, companyInfo.Fax), string.Format("{0} {1}", Resources.RS_EMail, companyInfo.Email), string.Format("{0} {1}", Resources.RS_Internet, companyInfo.Internet.Replace(@"\n", Environment.NewLine)) };
            this.txtCompany.Lines = strArray;
        }

        private void CreateRegistrationInfoSystem()
        {
            // The leading empty entry makes the box start with a blank line, and cmdInfo_Click
            // appends this text to the mail.
            string[] strArray = new string[] { string.Empty, string.Format("{0} {1}", Resources.RS_Computer, Environment.MachineName), string.Format("{0} {1}", Resources.RS_Benutzername, Environment.UserName), string.Format("{0} {1}", Resources.RS_Betriebsystem, Environment.OSVersion.VersionString), string.Format("{0} {1}", Resources.RS_DotnetFrameworkVersion, Environment.Version) };
            this.txtSystemInfo.Lines = strArray;
        }

        private void FormInfo_HelpRequested(object sender, HelpEventArgs e)
        {
        }

        /// <summary>
        /// Write-only; the visibility is kept on the link label itself, with no backing field.
        /// </summary>
        public bool LinkOrderFormVisible
        {
            set
            {
                this.linkLabelOrder.Visible = value;
            }
        }

        public bool LinkOnlineShopVisible
        {
            set
            {
                this.linkLabelOnlineShop.Visible = value;
            }
        }

        private void linkLabelOrder_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            WebFunctions.OpenUrl(Resources.RS_Onlineshop);
        }

        private void linkLabelOnlineShop_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            WebFunctions.OpenUrl(Resources.RS_BestellscheinPdf);
        }

        private void CreateLvFileProgramm()
        {
            // Columns are added on each call, so this expects to run once per form.
            // AutoResizeColumns then replaces the fixed widths of 100 and 50 with content widths.
            this.lvFile.View = View.Details;
            this.lvFile.Columns.Add(Resources.RS_Datei, 100, HorizontalAlignment.Left);
            this.lvFile.Columns.Add(Resources.RS_Version, 50, HorizontalAlignment.Left);
            this.lvFile.Columns.Add(Resources.RS_Aenderungsdatum, 50, HorizontalAlignment.Left);
            List<ProgrammFileInfo> list = this._infoPresenter.FileList();
            foreach (ProgrammFileInfo info in list)
            {
                ListViewItem item = new ListViewItem {
                    Text = info.Name
                };
                ListViewItem item2 = item;
                item2.SubItems.Add(info.Version);
                item2.SubItems.Add(info.ChangedDate);
                this.lvFile.Items.Add(item2);
            }
            this.lvFile.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);
        }

        private void CreateSystemInfoProgramm()
        {
            this.lblInfo.Text = this._infoPresenter.ProgrammNameVersionRelease;
        }

        private void InitFormInfo()
        {
            this.Text = string.Format("{0} {1}", Resources.RS_InfoZu, this._infoPresenter.ProductName);
            this.picLogo.Image = this._infoPresenter.AppIcon;
            // RS_Copyright is a format string that receives the current year.
            this.lblCopyr.Text = string.Format(Resources.RS_Copyright, DateTime.Today.Year);
            this.txtCopy.Value = this._infoPresenter.CopyRightOtherModules;
            // If the file is missing, picCompany keeps whatever image its resources gave it.
            if (File.Exists(this._infoPresenter.ImageCompanyPath))
            {
                // A Bitmap built from a path keeps the file open for as long as the Bitmap exists,
                // so a copy is shown and the file is released at once.
                using (Bitmap fileBitmap = new Bitmap(this._infoPresenter.ImageCompanyPath))
                {
                    this.picCompany.Image = new Bitmap(fileBitmap);
                }
            }
            this.CreateSystemInfoProgramm();
            this.CreateRegistrationInfoCompany();
            this.CreateLvFileProgramm();
            this.CreateRegistrationInfoSystem();
        }

        private void PictureBox1_Click(object sender, EventArgs e)
        {
            // Opens the raw Internet value, without the line-break replacement used in the company
            // text.
            WebFunctions.OpenUrl(this._infoPresenter.CompanyInfo.Internet);
        }

        private void richTextBox2_LinkClicked(object sender, LinkClickedEventArgs e)
        {
            // txtCompany raises LinkClicked for links it detects in its text, and the link text is
            // opened as given.
            WebFunctions.OpenUrl(e.LinkText);
        }

        /// <summary>
        /// Public, but reads _infoPresenter, so SetPresenter must have run first.
        /// </summary>
        public void SetRegistrationValues(LicenseInfo licenseInfo)
        {
            if (licenseInfo.DelphiRegistrationText != null)
            {
                this.txtKopierschutz.Clear();
                foreach (string str in licenseInfo.DelphiRegistrationText)
                {
                    // Each line is preceded by a newline, so the box starts with an empty line.
                    // For example, ["A","B"] gives newline, A, newline, B.
                    this.txtKopierschutz.AppendText(Environment.NewLine + str);
                }
            }
            this.lblValueDemoName.Text = this._infoPresenter.ProgrammNameVersionRelease;
            this.lblValueDemoVersion.Text = licenseInfo.LicenseName;
            this.lblValueDemofirma.Text = licenseInfo.Organization;
            this.lblValueUserName.Text = licenseInfo.Name;
            // The label named lblValueUserFirma shows the serial number.
            this.lblValueUserFirma.Text = licenseInfo.SerialNumber;
            this.lblValueActivate.Text = licenseInfo.IsActivatedText;
            StringBuilder builder = new StringBuilder();
            // A null or empty ValidToText leaves the label empty; otherwise it shows the text
            // followed by a line break.
            if (!string.IsNullOrEmpty(licenseInfo.ValidToText))
            {
                builder.AppendLine(licenseInfo.ValidToText);
            }
            this.lblValueTime.Text = builder.ToString();
            // Network versions hide all three registration buttons. Otherwise btnReg shows only
            // for non-trial licenses, and btnAktivieren shows only when the license is neither
            // trial nor activated. btnOrderSchließen is left as it was.
            if (licenseInfo.IsNetworkVersion)
            {
                this.btnAktivieren.Hide();
                this.btnOrderSchließen.Hide();
                this.btnReg.Hide();
            }
            else
            {
                if (licenseInfo.IsTrail)
                {
                    this.btnReg.Hide();
                }
                else
                {
                    this.btnReg.Show();
                }
                if (licenseInfo.IsTrail || licenseInfo.IsActivated)
                {
                    this.btnAktivieren.Hide();
                }
                else
                {
                    this.btnAktivieren.Show();
                }
            }
        }

        /// <summary>
        /// Disposes the designer components and the company picture, then the base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            // PictureBox does not dispose its Image, so the bitmap copy from InitFormInfo is
            // released here.
            if (disposing && (this.picCompany != null) && (this.picCompany.Image != null))
            {
                this.picCompany.Image.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates every control, lays it out from the form's resources and wires the handlers. The
        /// tabs are added in the order Info, System, Registration and DelphiRegistration, matching
        /// the index constants. btnReg calls DeleteRegistration, while btnOrderSchließen and
        /// btnRegistrierungAendern share the change handler. Both license links share the PDF
        /// handler.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(FormInfo));
            UltraTab tabInfo = new UltraTab();
            UltraTab tabSystem = new UltraTab();
            UltraTab tabRegistration = new UltraTab();
            UltraTab tabDelphiRegistration = new UltraTab();
            this.tabPageInfo = new UltraTabPageControl();
            this.grdInfo = new TableLayoutPanel();
            this.picCompany = new PictureBox();
            this.txtCompany = new RichTextBox();
            this.picLogo = new PictureBox();
            this.lblCopyr = new Label();
            this.txtCopy = new UltraFormattedLinkLabel();
            this.lblInfo = new Label();
            this.tabPageSystem = new UltraTabPageControl();
            this.grdSystem = new TableLayoutPanel();
            this.lvFile = new ListView();
            this.txtSystemInfo = new RichTextBox();
            this.cmdInfo = new Button();
            this.tabPageRegistration = new UltraTabPageControl();
            this.grdRegistration = new TableLayoutPanel();
            this.pnlLinks = new Panel();
            this.linkLabelLicense = new LinkLabel();
            this.linkLabelOnlineShop = new LinkLabel();
            this.linkLabelOrder = new LinkLabel();
            this.grdLicense = new TableLayoutPanel();
            this.lblValueUserFirma = new Label();
            this.lblValueDemofirma = new Label();
            this.lblValueUserName = new Label();
            this.lblValueActivate = new Label();
            this.lblValueDemoVersion = new Label();
            this.lblValueDemoName = new Label();
            this.lblValueTime = new Label();
            this.lblUserFirma = new Label();
            this.lblDemoFirma = new Label();
            this.lblUserName = new Label();
            this.lblActivate = new Label();
            this.lblDemoVersion = new Label();
            this.lblDemoName = new Label();
            this.pnlRegistrationButtons = new Panel();
            this.btnAktivieren = new Button();
            this.btnReg = new Button();
            this.btnOrderSchließen = new Button();
            this.tabPageDelphiRegistration = new UltraTabPageControl();
            this.grdDelphiRegistration = new TableLayoutPanel();
            this.pnlDelphiSpacer = new Panel();
            this.pnlDelphiLinks = new Panel();
            this.linkLabelDelphiLicense = new LinkLabel();
            this.grdKopierschutz = new TableLayoutPanel();
            this.txtKopierschutz = new RichTextBox();
            this.pnlDelphiButtons = new Panel();
            this.btnRegistrierungAendern = new Button();
            this.grdMain = new TableLayoutPanel();
            this.utcMain = new UltraTabControl();
            this.utcSharedControlsPage = new UltraTabSharedControlsPage();
            this.pnlButtons = new Panel();
            this.btnClose = new Button();
            this.btnDatenlöschen = new Button();
            this.tabPageInfo.SuspendLayout();
            this.grdInfo.SuspendLayout();
            ((ISupportInitialize)this.picCompany).BeginInit();
            ((ISupportInitialize)this.picLogo).BeginInit();
            this.tabPageSystem.SuspendLayout();
            this.grdSystem.SuspendLayout();
            this.tabPageRegistration.SuspendLayout();
            this.grdRegistration.SuspendLayout();
            this.pnlLinks.SuspendLayout();
            this.grdLicense.SuspendLayout();
            this.pnlRegistrationButtons.SuspendLayout();
            this.tabPageDelphiRegistration.SuspendLayout();
            this.grdDelphiRegistration.SuspendLayout();
            this.pnlDelphiLinks.SuspendLayout();
            this.grdKopierschutz.SuspendLayout();
            this.pnlDelphiButtons.SuspendLayout();
            this.grdMain.SuspendLayout();
            ((ISupportInitialize)this.utcMain).BeginInit();
            this.utcMain.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabPageInfo
            // 
            this.tabPageInfo.Controls.Add(this.grdInfo);
            resources.ApplyResources(this.tabPageInfo, "tabPageInfo");
            this.tabPageInfo.Name = "tabPageInfo";
            // 
            // grdInfo
            // 
            resources.ApplyResources(this.grdInfo, "grdInfo");
            this.grdInfo.Controls.Add(this.picCompany, 4, 0);
            this.grdInfo.Controls.Add(this.txtCompany, 1, 4);
            this.grdInfo.Controls.Add(this.picLogo, 1, 1);
            this.grdInfo.Controls.Add(this.lblCopyr, 1, 5);
            this.grdInfo.Controls.Add(this.txtCopy, 1, 6);
            this.grdInfo.Controls.Add(this.lblInfo, 2, 1);
            this.grdInfo.Name = "grdInfo";
            // 
            // picCompany
            // 
            this.picCompany.BackColor = Color.Transparent;
            resources.ApplyResources(this.picCompany, "picCompany");
            this.picCompany.Cursor = Cursors.Hand;
            this.picCompany.Name = "picCompany";
            this.grdInfo.SetRowSpan(this.picCompany, 3);
            this.picCompany.TabStop = false;
            this.picCompany.Click += new EventHandler(this.PictureBox1_Click);
            // 
            // txtCompany
            // 
            this.txtCompany.BackColor = Color.White;
            this.txtCompany.BorderStyle = BorderStyle.None;
            this.grdInfo.SetColumnSpan(this.txtCompany, 4);
            resources.ApplyResources(this.txtCompany, "txtCompany");
            this.txtCompany.Name = "txtCompany";
            this.txtCompany.ReadOnly = true;
            this.txtCompany.LinkClicked += new LinkClickedEventHandler(this.richTextBox2_LinkClicked);
            // 
            // picLogo
            // 
            resources.ApplyResources(this.picLogo, "picLogo");
            this.picLogo.Name = "picLogo";
            this.picLogo.TabStop = false;
            // 
            // lblCopyr
            // 
            resources.ApplyResources(this.lblCopyr, "lblCopyr");
            this.grdInfo.SetColumnSpan(this.lblCopyr, 4);
            this.lblCopyr.Name = "lblCopyr";
            // 
            // txtCopy
            // 
            this.txtCopy.BorderStyle = UIElementBorderStyle.None;
            this.grdInfo.SetColumnSpan(this.txtCopy, 4);
            resources.ApplyResources(this.txtCopy, "txtCopy");
            this.txtCopy.Name = "txtCopy";
            this.txtCopy.ScrollBarDisplayStyle = ScrollBarDisplayStyle.Never;
            this.txtCopy.TabStop = true;
            // 
            // lblInfo
            // 
            resources.ApplyResources(this.lblInfo, "lblInfo");
            this.grdInfo.SetColumnSpan(this.lblInfo, 2);
            this.lblInfo.Name = "lblInfo";
            // 
            // tabPageSystem
            // 
            this.tabPageSystem.Controls.Add(this.grdSystem);
            resources.ApplyResources(this.tabPageSystem, "tabPageSystem");
            this.tabPageSystem.Name = "tabPageSystem";
            // 
            // grdSystem
            // 
            resources.ApplyResources(this.grdSystem, "grdSystem");
            this.grdSystem.Controls.Add(this.lvFile, 1, 1);
            this.grdSystem.Controls.Add(this.txtSystemInfo, 1, 2);
            this.grdSystem.Controls.Add(this.cmdInfo, 2, 2);
            this.grdSystem.Name = "grdSystem";
            // 
            // lvFile
            // 
            this.grdSystem.SetColumnSpan(this.lvFile, 2);
            resources.ApplyResources(this.lvFile, "lvFile");
            this.lvFile.Name = "lvFile";
            this.lvFile.UseCompatibleStateImageBehavior = false;
            // 
            // txtSystemInfo
            // 
            resources.ApplyResources(this.txtSystemInfo, "txtSystemInfo");
            this.txtSystemInfo.Name = "txtSystemInfo";
            // 
            // cmdInfo
            // 
            resources.ApplyResources(this.cmdInfo, "cmdInfo");
            this.cmdInfo.Name = "cmdInfo";
            this.cmdInfo.UseVisualStyleBackColor = true;
            this.cmdInfo.Click += new EventHandler(this.cmdInfo_Click);
            // 
            // tabPageRegistration
            // 
            this.tabPageRegistration.Controls.Add(this.grdRegistration);
            resources.ApplyResources(this.tabPageRegistration, "tabPageRegistration");
            this.tabPageRegistration.Name = "tabPageRegistration";
            // 
            // grdRegistration
            // 
            resources.ApplyResources(this.grdRegistration, "grdRegistration");
            this.grdRegistration.Controls.Add(this.pnlLinks, 1, 3);
            this.grdRegistration.Controls.Add(this.grdLicense, 1, 1);
            this.grdRegistration.Controls.Add(this.pnlRegistrationButtons, 1, 4);
            this.grdRegistration.Name = "grdRegistration";
            // 
            // pnlLinks
            // 
            this.grdRegistration.SetColumnSpan(this.pnlLinks, 2);
            this.pnlLinks.Controls.Add(this.linkLabelLicense);
            this.pnlLinks.Controls.Add(this.linkLabelOnlineShop);
            this.pnlLinks.Controls.Add(this.linkLabelOrder);
            resources.ApplyResources(this.pnlLinks, "pnlLinks");
            this.pnlLinks.Name = "pnlLinks";
            // 
            // linkLabelLicense
            // 
            resources.ApplyResources(this.linkLabelLicense, "linkLabelLicense");
            this.linkLabelLicense.Name = "linkLabelLicense";
            this.linkLabelLicense.TabStop = true;
            this.linkLabelLicense.Click += new EventHandler(this.linkLabelLicense_Click);
            // 
            // linkLabelOnlineShop
            // 
            resources.ApplyResources(this.linkLabelOnlineShop, "linkLabelOnlineShop");
            this.linkLabelOnlineShop.Name = "linkLabelOnlineShop";
            this.linkLabelOnlineShop.TabStop = true;
            this.linkLabelOnlineShop.LinkClicked += new LinkLabelLinkClickedEventHandler(this.linkLabelOnlineShop_LinkClicked);
            // 
            // linkLabelOrder
            // 
            resources.ApplyResources(this.linkLabelOrder, "linkLabelOrder");
            this.linkLabelOrder.Name = "linkLabelOrder";
            this.linkLabelOrder.TabStop = true;
            this.linkLabelOrder.LinkClicked += new LinkLabelLinkClickedEventHandler(this.linkLabelOrder_LinkClicked);
            // 
            // grdLicense
            // 
            resources.ApplyResources(this.grdLicense, "grdLicense");
            this.grdRegistration.SetColumnSpan(this.grdLicense, 2);
            this.grdLicense.Controls.Add(this.lblValueUserFirma, 1, 5);
            this.grdLicense.Controls.Add(this.lblValueDemofirma, 1, 4);
            this.grdLicense.Controls.Add(this.lblValueUserName, 1, 3);
            this.grdLicense.Controls.Add(this.lblValueActivate, 1, 2);
            this.grdLicense.Controls.Add(this.lblValueDemoVersion, 1, 1);
            this.grdLicense.Controls.Add(this.lblValueDemoName, 1, 0);
            this.grdLicense.Controls.Add(this.lblValueTime, 0, 6);
            this.grdLicense.Controls.Add(this.lblUserFirma, 0, 5);
            this.grdLicense.Controls.Add(this.lblDemoFirma, 0, 4);
            this.grdLicense.Controls.Add(this.lblUserName, 0, 3);
            this.grdLicense.Controls.Add(this.lblActivate, 0, 2);
            this.grdLicense.Controls.Add(this.lblDemoVersion, 0, 1);
            this.grdLicense.Controls.Add(this.lblDemoName, 0, 0);
            this.grdLicense.Name = "grdLicense";
            this.grdRegistration.SetRowSpan(this.grdLicense, 2);
            // 
            // lblValueUserFirma
            // 
            resources.ApplyResources(this.lblValueUserFirma, "lblValueUserFirma");
            this.lblValueUserFirma.Name = "lblValueUserFirma";
            // 
            // lblValueDemofirma
            // 
            resources.ApplyResources(this.lblValueDemofirma, "lblValueDemofirma");
            this.lblValueDemofirma.Name = "lblValueDemofirma";
            // 
            // lblValueUserName
            // 
            resources.ApplyResources(this.lblValueUserName, "lblValueUserName");
            this.lblValueUserName.Name = "lblValueUserName";
            // 
            // lblValueActivate
            // 
            resources.ApplyResources(this.lblValueActivate, "lblValueActivate");
            this.lblValueActivate.Name = "lblValueActivate";
            // 
            // lblValueDemoVersion
            // 
            resources.ApplyResources(this.lblValueDemoVersion, "lblValueDemoVersion");
            this.lblValueDemoVersion.Name = "lblValueDemoVersion";
            // 
            // lblValueDemoName
            // 
            resources.ApplyResources(this.lblValueDemoName, "lblValueDemoName");
            this.lblValueDemoName.Name = "lblValueDemoName";
            // 
            // lblValueTime
            // 
            resources.ApplyResources(this.lblValueTime, "lblValueTime");
            this.grdLicense.SetColumnSpan(this.lblValueTime, 2);
            this.lblValueTime.Name = "lblValueTime";
            // 
            // lblUserFirma
            // 
            resources.ApplyResources(this.lblUserFirma, "lblUserFirma");
            this.lblUserFirma.Name = "lblUserFirma";
            // 
            // lblDemoFirma
            // 
            resources.ApplyResources(this.lblDemoFirma, "lblDemoFirma");
            this.lblDemoFirma.Name = "lblDemoFirma";
            // 
            // lblUserName
            // 
            resources.ApplyResources(this.lblUserName, "lblUserName");
            this.lblUserName.Name = "lblUserName";
            // 
            // lblActivate
            // 
            resources.ApplyResources(this.lblActivate, "lblActivate");
            this.lblActivate.Name = "lblActivate";
            // 
            // lblDemoVersion
            // 
            resources.ApplyResources(this.lblDemoVersion, "lblDemoVersion");
            this.lblDemoVersion.Name = "lblDemoVersion";
            // 
            // lblDemoName
            // 
            resources.ApplyResources(this.lblDemoName, "lblDemoName");
            this.lblDemoName.Name = "lblDemoName";
            // 
            // pnlRegistrationButtons
            // 
            this.grdRegistration.SetColumnSpan(this.pnlRegistrationButtons, 2);
            this.pnlRegistrationButtons.Controls.Add(this.btnAktivieren);
            this.pnlRegistrationButtons.Controls.Add(this.btnReg);
            this.pnlRegistrationButtons.Controls.Add(this.btnOrderSchließen);
            resources.ApplyResources(this.pnlRegistrationButtons, "pnlRegistrationButtons");
            this.pnlRegistrationButtons.Name = "pnlRegistrationButtons";
            // 
            // btnAktivieren
            // 
            resources.ApplyResources(this.btnAktivieren, "btnAktivieren");
            this.btnAktivieren.Name = "btnAktivieren";
            this.btnAktivieren.UseVisualStyleBackColor = true;
            this.btnAktivieren.Click += new EventHandler(this.btnAktivieren_Click);
            // 
            // btnReg
            // 
            resources.ApplyResources(this.btnReg, "btnReg");
            this.btnReg.Name = "btnReg";
            this.btnReg.UseVisualStyleBackColor = true;
            this.btnReg.Click += new EventHandler(this.btnRegistrierungLöschen_Click);
            // 
            // btnOrderSchließen
            // 
            resources.ApplyResources(this.btnOrderSchließen, "btnOrderSchließen");
            this.btnOrderSchließen.Name = "btnOrderSchließen";
            this.btnOrderSchließen.UseVisualStyleBackColor = true;
            this.btnOrderSchließen.Click += new EventHandler(this.btnRegistrierungAendern_Click);
            // 
            // tabPageDelphiRegistration
            // 
            this.tabPageDelphiRegistration.Controls.Add(this.grdDelphiRegistration);
            resources.ApplyResources(this.tabPageDelphiRegistration, "tabPageDelphiRegistration");
            this.tabPageDelphiRegistration.Name = "tabPageDelphiRegistration";
            // 
            // grdDelphiRegistration
            // 
            resources.ApplyResources(this.grdDelphiRegistration, "grdDelphiRegistration");
            this.grdDelphiRegistration.Controls.Add(this.pnlDelphiSpacer, 1, 3);
            this.grdDelphiRegistration.Controls.Add(this.pnlDelphiLinks, 1, 3);
            this.grdDelphiRegistration.Controls.Add(this.grdKopierschutz, 1, 1);
            this.grdDelphiRegistration.Controls.Add(this.pnlDelphiButtons, 1, 4);
            this.grdDelphiRegistration.Name = "grdDelphiRegistration";
            // 
            // pnlDelphiSpacer
            // 
            resources.ApplyResources(this.pnlDelphiSpacer, "pnlDelphiSpacer");
            this.pnlDelphiSpacer.Name = "pnlDelphiSpacer";
            // 
            // pnlDelphiLinks
            // 
            this.pnlDelphiLinks.Controls.Add(this.linkLabelDelphiLicense);
            resources.ApplyResources(this.pnlDelphiLinks, "pnlDelphiLinks");
            this.pnlDelphiLinks.Name = "pnlDelphiLinks";
            // 
            // linkLabelDelphiLicense
            // 
            resources.ApplyResources(this.linkLabelDelphiLicense, "linkLabelDelphiLicense");
            this.linkLabelDelphiLicense.Name = "linkLabelDelphiLicense";
            this.linkLabelDelphiLicense.TabStop = true;
            this.linkLabelDelphiLicense.Click += new EventHandler(this.linkLabelLicense_Click);
            // 
            // grdKopierschutz
            // 
            resources.ApplyResources(this.grdKopierschutz, "grdKopierschutz");
            this.grdDelphiRegistration.SetColumnSpan(this.grdKopierschutz, 2);
            this.grdKopierschutz.Controls.Add(this.txtKopierschutz, 0, 0);
            this.grdKopierschutz.Name = "grdKopierschutz";
            this.grdDelphiRegistration.SetRowSpan(this.grdKopierschutz, 2);
            // 
            // txtKopierschutz
            // 
            resources.ApplyResources(this.txtKopierschutz, "txtKopierschutz");
            this.txtKopierschutz.BackColor = Color.White;
            this.txtKopierschutz.BorderStyle = BorderStyle.None;
            this.grdKopierschutz.SetColumnSpan(this.txtKopierschutz, 2);
            this.txtKopierschutz.Name = "txtKopierschutz";
            this.txtKopierschutz.ReadOnly = true;
            this.grdKopierschutz.SetRowSpan(this.txtKopierschutz, 7);
            // 
            // pnlDelphiButtons
            // 
            this.grdDelphiRegistration.SetColumnSpan(this.pnlDelphiButtons, 2);
            this.pnlDelphiButtons.Controls.Add(this.btnRegistrierungAendern);
            resources.ApplyResources(this.pnlDelphiButtons, "pnlDelphiButtons");
            this.pnlDelphiButtons.Name = "pnlDelphiButtons";
            // 
            // btnRegistrierungAendern
            // 
            resources.ApplyResources(this.btnRegistrierungAendern, "btnRegistrierungAendern");
            this.btnRegistrierungAendern.Name = "btnRegistrierungAendern";
            this.btnRegistrierungAendern.UseVisualStyleBackColor = true;
            this.btnRegistrierungAendern.Click += new EventHandler(this.btnRegistrierungAendern_Click);
            // 
            // grdMain
            // 
            resources.ApplyResources(this.grdMain, "grdMain");
            this.grdMain.Controls.Add(this.utcMain, 0, 0);
            this.grdMain.Controls.Add(this.pnlButtons, 0, 1);
            this.grdMain.Name = "grdMain";
            // 
            // utcMain
            // 
            this.utcMain.Controls.Add(this.utcSharedControlsPage);
            this.utcMain.Controls.Add(this.tabPageInfo);
            this.utcMain.Controls.Add(this.tabPageSystem);
            this.utcMain.Controls.Add(this.tabPageRegistration);
            this.utcMain.Controls.Add(this.tabPageDelphiRegistration);
            resources.ApplyResources(this.utcMain, "utcMain");
            this.utcMain.Name = "utcMain";
            this.utcMain.SharedControlsPage = this.utcSharedControlsPage;
            tabInfo.TabPage = this.tabPageInfo;
            resources.ApplyResources(tabInfo, "tabInfo");
            tabInfo.ForceApplyResources = "";
            tabSystem.TabPage = this.tabPageSystem;
            resources.ApplyResources(tabSystem, "tabSystem");
            tabSystem.ForceApplyResources = "";
            tabRegistration.TabPage = this.tabPageRegistration;
            resources.ApplyResources(tabRegistration, "tabRegistration");
            tabRegistration.ForceApplyResources = "";
            tabDelphiRegistration.TabPage = this.tabPageDelphiRegistration;
            resources.ApplyResources(tabDelphiRegistration, "tabDelphiRegistration");
            tabDelphiRegistration.ForceApplyResources = "";
            this.utcMain.Tabs.AddRange(new UltraTab[] { tabInfo, tabSystem, tabRegistration, tabDelphiRegistration });
            this.utcMain.ViewStyle = ViewStyle.Office2007;
            // 
            // utcSharedControlsPage
            // 
            resources.ApplyResources(this.utcSharedControlsPage, "utcSharedControlsPage");
            this.utcSharedControlsPage.Name = "utcSharedControlsPage";
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnClose);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // btnDatenlöschen
            // 
            resources.ApplyResources(this.btnDatenlöschen, "btnDatenlöschen");
            this.btnDatenlöschen.DialogResult = DialogResult.Cancel;
            this.btnDatenlöschen.Name = "btnDatenlöschen";
            this.btnDatenlöschen.UseVisualStyleBackColor = true;
            // 
            // FormInfo
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.Controls.Add(this.grdMain);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormInfo";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.HelpRequested += new HelpEventHandler(this.FormInfo_HelpRequested);
            this.tabPageInfo.ResumeLayout(false);
            this.grdInfo.ResumeLayout(false);
            this.grdInfo.PerformLayout();
            ((ISupportInitialize)this.picCompany).EndInit();
            ((ISupportInitialize)this.picLogo).EndInit();
            this.tabPageSystem.ResumeLayout(false);
            this.grdSystem.ResumeLayout(false);
            this.tabPageRegistration.ResumeLayout(false);
            this.grdRegistration.ResumeLayout(false);
            this.pnlLinks.ResumeLayout(false);
            this.pnlLinks.PerformLayout();
            this.grdLicense.ResumeLayout(false);
            this.grdLicense.PerformLayout();
            this.pnlRegistrationButtons.ResumeLayout(false);
            this.tabPageDelphiRegistration.ResumeLayout(false);
            this.grdDelphiRegistration.ResumeLayout(false);
            this.pnlDelphiLinks.ResumeLayout(false);
            this.pnlDelphiLinks.PerformLayout();
            this.grdKopierschutz.ResumeLayout(false);
            this.pnlDelphiButtons.ResumeLayout(false);
            this.grdMain.ResumeLayout(false);
            ((ISupportInitialize)this.utcMain).EndInit();
            this.utcMain.ResumeLayout(false);
            this.pnlButtons.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
