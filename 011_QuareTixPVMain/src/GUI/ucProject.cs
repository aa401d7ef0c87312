/*
 * Shows and edits a project's master data: title, number, editor, commissioning date, description,
 * image and the plant-site address. LoadPage pulls the shared project model from ModelClass, then
 * binds each control to the Value of a model item. Address edits flow through an
 * AnschriftPresenter that lists the countries, runs the ZIP search and composes the multi-line
 * address text. The m_Init flag is set while bindings are built, so the country handler does not
 * write back into the model. Country and date changes also touch other shared models, and then
 * trigger ErrorController's error collection.
 */
#region Using

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.Data;
using System.Drawing;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Serialization;
using Infragistics.Win.FormattedLinkLabel;
using Infragistics.Win.UltraWinEditors;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.WorkflowManager;
using QuareTix.PV.Main.ErrorHandling;

#endregion

namespace QuareTix.PV.Main.GUI
{
    public class ucProject : Page
    {
        #region Data Members

        /// <summary>
        /// Presenter for the site address. It is rebuilt only when the model's site-address object
        /// changes, and it supplies the country list and ZIP lookup.
        /// </summary>
        private IAnschriftPresenter AnschriftPresenter;
        /// <summary>
        /// Last image file chosen or dropped. It is preset as the file name in the next open
        /// dialog, and cleared when the image is deleted.
        /// </summary>
        private string m_ImagePath;
        /// <summary>
        /// True only while InitProjectdata runs. cboCountry_SelectedIndexChanged checks it so that
        /// filling and preselecting the combo does not count as a user edit.
        /// </summary>
        private bool m_Init;
        /// <summary>
        /// The site-address object the current AnschriftPresenter was built for. InitProjectdata
        /// compares against it to decide whether to rebuild the presenter.
        /// </summary>
        private Adresse m_AnlagenStandort;

        private IContainer components;
        private Label lblDescription;
        private UltraTextEditor txtEditor;
        private Label lblProjectTitle;
        private Label lblEditor;
        private UltraTextEditor txtProjectNumber;
        private UltraTextEditor txtProjectTitle;
        private Label lblProjectNumber;
        private OpenFileDialog openFileDialog;
        private Button btnDeleteImage;
        private Button btnLoadImage;
        private UltraPictureBox picProjectImage;
        private Label lblImage;
        private Label lblSiteHeader;
        private Label lblAddress;
        private Button btnEditCustomer;
        private ToolTip toolTip;
        private Button btnZipSearch;
        private ComboBox cboCountry;
        private Label lblCountry;
        private UltraTextEditor txtStreet;
        private UltraTextEditor txtState;
        private UltraTextEditor txtCity;
        private Label lblStreet;
        private Label lblState;
        private Label lblCity;
        private UltraTextEditor txtZipCode;
        private Label lblZipCode;
        private UltraDateTimeEditor dteCommissioningDate;
        private Label lblCommissioningDate;
        private TableLayoutPanel tlpMain;
        private UltraFormattedTextEditor fteDescription;
        private UltraFormattedTextEditor fteAddress;
        private Label lblCustomer;
        private TableLayoutPanel tlpZipCode;
        private TableLayoutPanel tlpImageButtons;
        private PictureBox picMergeAddress;
        private TableLayoutPanel tlpAddressHeader;

        #endregion Data Members

        #region Constructor

        public ucProject(string caption)
            : base(caption)
        {
            InitializeComponent();
            m_ImagePath = string.Empty;
        }

        #endregion Constructor

        #region Public Methods
        /// <summary>
        /// Set in InitProjectdata from ModelClass.Instance.ProjectData. The event handlers
        /// dereference it, so they rely on LoadPage having run first.
        /// </summary>
        public ProjectdataModel Data { get; set; }

        #endregion Public Methods

        #region Private Methods

        /// <summary>
        /// Runs the base page loading first, then re-reads the project model and rebinds every
        /// control to it.
        /// </summary>
        public override void LoadPage()
        {
            base.LoadPage();
            InitProjectdata();
        }

        /// <summary>
        /// Initialisiert alle Datenbindungen der Projektdaten
        /// </summary>
        private void InitProjectdata()
        {
            // Raised before any binding or combo change, and lowered only at the end. Every
            // SelectedIndexChanged raised during setup is therefore ignored.
            m_Init = true;

            Data = ModelClass.Instance.ProjectData;

            // A new project model can carry a different site-address instance. The presenter is
            // recreated then, so it does not keep working on the old address.
            if (m_AnlagenStandort == null || m_AnlagenStandort != Data.AnlagenStandort)
            {
                AnschriftPresenter = new AnschriftPresenter(Data.AnlagenStandort);
                m_AnlagenStandort = Data.AnlagenStandort;
            }

            // data binding
            InitBindings();

            m_Init = false;
        }

        void picMergeAddress_Click(object sender, EventArgs e)
        {
            // Pushes every bound control's current text into the model before composing. Edits
            // that have not been validated yet, such as a street still being typed, are then part
            // of the merged address.
            var ctrls = GuiConfig.GetAllControls(this);
            var query = ctrls.SelectMany(c => c.DataBindings.Cast<Binding>(), (c, p) => p);
            foreach (Binding binding in query)
            {
                binding.WriteValue();
            }
            //Adresse zusammenführen
            var anschrPres = new AnschriftPresenter(Data.AnlagenStandort);
            // The composed text uses the site-address fields, the combo's display text and the
            // selected country's IsoCode. It goes to both the model and the editor, so the display
            // updates at once.
            string address = anschrPres.WriteAddressText(Data.AnlagenStandort, cboCountry.Text, ((ICountry)cboCountry.SelectedItem).IsoCode);
            Data.AnlagenStandort.Anschrift.Value = address;
            fteAddress.Text = address;        

        }

        private void InitCountries()
        {
            // Read before DataSource is assigned. Assigning the list moves the selection, and the
            // stored code would otherwise be needed after that change.
            string country = Data.AnlagenStandort.Country.Value;
            int i;

            cboCountry.DataSource = this.AnschriftPresenter.GetTranslatedCountries(); //Country List

            // Autocomplete entries are taken from the combo's own item strings. Typed completions
            // therefore match the translated names shown in the list.
            var acsc = new string[this.AnschriftPresenter.Countries.Count];
            for (i = 0; i < this.AnschriftPresenter.Countries.Count; i++)
            {
                acsc[i] = cboCountry.Items[i].ToString();
            }
            cboCountry.AutoCompleteCustomSource = new AutoCompleteStringCollection();
            cboCountry.AutoCompleteCustomSource.AddRange(acsc);
            // Selects the first item whose IsoCode equals the stored code. If none matches, the
            // selection made by the DataSource assignment stays.
            foreach (var cC in cboCountry.Items.Cast<ICountry>().Where(cC => cC.IsoCode == country))
            {
                cboCountry.SelectedItem = cC;
                break;
            }
        }

        /// <summary>
        /// Shows the model's image and enables the delete button only when an image is present.
        /// Every load, drop and delete path ends here.
        /// </summary>
        private void UpdateProjectImage()
        {
            picProjectImage.Image = Data.Projektabbildung.Value;
            btnDeleteImage.Enabled = ((object)picProjectImage.Image != null);
        }

        /// <summary>
        /// Binds each control's property to the Value of a model item. Address fields are bound
        /// twice, to a label and to an editor. Combo and image are handled after the bindings,
        /// while m_Init is still set.
        /// </summary>
        private void InitBindings()
        {
            SetOrResetDataBinding(lblProjectTitle, new Binding("Text", Data.Projekttitel, "Value"));
            SetOrResetDataBinding(lblEditor, new Binding("Text", Data.Bearbeiterin, "Value"));
            SetOrResetDataBinding(lblProjectNumber, new Binding("Text", Data.Projektnummer, "Value"));
            SetOrResetDataBinding(dteCommissioningDate, new Binding("DateTime", Data.InbetriebnahmeDatum, "Value"));
            SetOrResetDataBinding(lblDescription, new Binding("Text", Data.Projektbeschreibung, "Value"));
            SetOrResetDataBinding(lblImage, new Binding("Image", Data.Projektabbildung, "Value"));
            SetOrResetDataBinding(lblCommissioningDate, new Binding("Text", Data.InbetriebnahmeDatum, "Value"));

            SetOrResetDataBinding(txtProjectTitle, new Binding("Text", Data.Projekttitel, "Value"));
            // NullText is the placeholder shown while the bound title is empty. The number and
            // editor fields below use the same pattern.
            txtProjectTitle.NullText = Resources.RS_Geben_Sie_einen_Projekttitel_ein;

            SetOrResetDataBinding(txtEditor, new Binding("Text", Data.Bearbeiterin, "Value"));
            txtEditor.NullText = Resources.RS_Geben_Sie_die_Bearbeiterin_ein;

            SetOrResetDataBinding(txtProjectNumber, new Binding("Text", Data.Projektnummer, "Value"));
            txtProjectNumber.NullText = Resources.RS_Geben_Sie_eine_Projektnummer_ein;

            SetOrResetDataBinding(fteDescription, new Binding("Value", Data.Projektbeschreibung, "Value"));

            SetOrResetDataBinding(lblCountry, new Binding("Text", Data.AnlagenStandort.Country, "Value")); //Countries

            SetOrResetDataBinding(lblStreet, new Binding("Text", Data.AnlagenStandort.RoadAndNumber, "Value")); //Street 1
            SetOrResetDataBinding(txtStreet, new Binding("Text", Data.AnlagenStandort.RoadAndNumber, "Value")); //Street 2
            SetOrResetDataBinding(lblZipCode, new Binding("Text", Data.AnlagenStandort.ZIPCode, "Value")); //ZIP 1
            SetOrResetDataBinding(txtZipCode, new Binding("Text", Data.AnlagenStandort.ZIPCode, "Value")); //ZIP 2
            SetOrResetDataBinding(lblCity, new Binding("Text", Data.AnlagenStandort.City, "Value")); // Place 1
            SetOrResetDataBinding(txtCity, new Binding("Text", Data.AnlagenStandort.City, "Value")); // Place 2
            SetOrResetDataBinding(lblState, new Binding("Text", Data.AnlagenStandort.State, "Value")); // State 1
            SetOrResetDataBinding(txtState, new Binding("Text", Data.AnlagenStandort.State, "Value")); // State 2

            // static labels text
            lblSiteHeader.Text = Resources.RS_Anlagenstandort;
            lblAddress.Text = Resources.RS_Adresse;

            // final address display (multi-line)
            SetOrResetDataBinding(fteAddress, new Binding("Value", Data.AnlagenStandort.Anschrift, "Value"));

            // countries (combobox)
            InitCountries();

            // project image
            UpdateProjectImage();
 
        }

        private void btnEditCustomer_Click(object sender, EventArgs e)
        {
            // Customer details are edited modally, with a presenter built over the customer
            // address and the site address passed along. Only an OK result triggers error
            // collection.
            Form f = new FormCustomerDetails(Data.CustomerDetails, new AnschriftPresenter(Data.KundenAdresse), Data.AnlagenStandort);
            var result = f.ShowDialog();
            if (result == DialogResult.OK)
            {
                ErrorController.Instance.CollectErrorsAndSend();
            }
        }

        private void btnLoadImage_Click(object sender, EventArgs e)
        {
            // The factory creates a new dialog on each click, replacing the designer-created one.
            // The previous path is preset as the file name.
            openFileDialog = FileDialogFactory.GetOpenFileDialog(Resources.RS_BildDateienBMP);
            openFileDialog.FileName = m_ImagePath;
            openFileDialog.ShowDialog(this);
            // The file name is read whatever the dialog result was. After a cancel it still holds
            // the preset path, so File.Exists decides whether the model image is replaced.
            m_ImagePath = openFileDialog.FileName;
            if (File.Exists(m_ImagePath))
            {
                Data.Projektabbildung.Value = Image.FromFile(m_ImagePath);
            }
            UpdateProjectImage();
        }

        private void btnDeleteImage_Click(object sender, EventArgs e)
        {
            // Clears the picture box, the model image and the remembered path. The next load
            // dialog therefore opens without a preset file.
            picProjectImage.Image = null;
            Data.Projektabbildung.Value = null;
            m_ImagePath = string.Empty;
            UpdateProjectImage();
        }

        private void btnZipSearch_Click(object sender, EventArgs e)
        {
            string PostOrt;
            string strasse;
            
            // The wait cursor is shown during the lookup and reset to the default at the end.
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;

            // Passes the ZIP text together with the selected country's IsoCode2 and IsoCode.
            // Results come back through the two out parameters.
            AnschriftPresenter.Zipcodesearch(
                txtZipCode.Text,
                ((ICountry)cboCountry.SelectedItem).IsoCode2,
                (cboCountry.SelectedItem as ICountry).IsoCode,
                out strasse, out PostOrt);

            if (!string.IsNullOrEmpty(PostOrt))
            {
                txtCity.Text = PostOrt;
                // Setting Text in code does not push the value until validation. The editor's
                // first binding is written explicitly so the model gets the found value now.
                txtCity.DataBindings[0].WriteValue();
                this.UpdateStatus();
            }

            if (!string.IsNullOrEmpty(strasse))
            {
                txtState.Text = strasse;
                txtState.DataBindings[0].WriteValue();
            }

            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// User country changes only. Calls during InitProjectdata, or with no ICountry selected,
        /// are ignored.
        /// </summary>
        private void cboCountry_SelectedIndexChanged(object sender, EventArgs e)
        {
            ICountry aktuelleLand = cboCountry.SelectedItem as ICountry;
            if (aktuelleLand != null && !m_Init)
            {
                // NEC temperature handling is switched off as soon as a country other than the
                // RS_ISOCodeUSA code is chosen. This handler never switches it back on.
                if (ModelClass.Instance.InverterData.Verschaltungsgrenzen.NecTemperatures && aktuelleLand.IsoCode != Resources.RS_ISOCodeUSA)
                {
                    ModelClass.Instance.InverterData.Verschaltungsgrenzen.NecTemperatures = false;
                }
                Data.AnlagenStandort.Country.Value = aktuelleLand.IsoCode;
                ErrorController.Instance.CollectErrorsAndSend();
            }
        }

        private void dteCommissioningDate_ValueChanged(object sender, EventArgs e)
        {
            // The model date is written first. The tariff update below then receives the new value
            // rather than the old one.
            Data.InbetriebnahmeDatum.Value = dteCommissioningDate.DateTime;

            //alle Tarife, die an das Inbetriebanhmedatum gebunden sind, aktualisieren die Gültigkeit
            ModelClass.Instance.ProductionTariffList.UpdateTariffGueltigkeit(
                ModelClass.Instance.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum, Data.InbetriebnahmeDatum.Value);

            ErrorController.Instance.CollectErrorsAndSend();
            UpdateStatus();
        }

        /// <summary>
        /// Shared by the street, ZIP, city, state, editor and project-number fields. It keeps at
        /// most 50 characters: a 60-character entry keeps characters 0 to 49. It then pushes the
        /// text through the "Text" binding.
        /// </summary>
        private void txtShort_Validating(object sender, CancelEventArgs e)
        {
            if (!(sender is UltraTextEditor)) return;
            var editor = sender as UltraTextEditor;
            if (editor.Text.Length > 50)
            {
                editor.Text = editor.Text.Substring(0, 50);
            }
            editor.DataBindings[nameof(UltraTextEditor.Text)].WriteValue();
            UpdateStatus();
        }

        /// <summary>
        /// Used for the project title. It works like txtShort_Validating but allows 100 characters,
        /// so a 130-character title is cut to its first 100.
        /// </summary>
        private void txtLong_Validating(object sender, CancelEventArgs e)
        {
            if (!(sender is UltraTextEditor)) return;
            var editor = sender as UltraTextEditor;
            if (editor.Text.Length > 100)
            {
                editor.Text = editor.Text.Substring(0, 100);
            }
            editor.DataBindings[nameof(UltraTextEditor.Text)].WriteValue();
            UpdateStatus();
        }

        private void picProjectImage_DragEnter(object sender, DragEventArgs e)
        {
            // The drag is accepted as a copy when at least one dropped file's extension appears in
            // the image-filter resource string. Otherwise Effect keeps its default and the drop is
            // refused.
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                // ...check if we trust the file type, and if we do
                //    then enable the drag and drop behavior
                string[] Filenames = (string[])e.Data.GetData(DataFormats.FileDrop);
                foreach (var Filename in Filenames)
                {
                    var Webbrowser_print_ext = Path.GetExtension(Filename) ?? "";
                    if (Resources.RS_BildDateienBMP.Contains(Webbrowser_print_ext))
                    {
                        e.Effect = DragDropEffects.Copy;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Only the first file whose extension appears in the filter is used, and any further files
        /// are ignored. The model image changes only if that file exists.
        /// </summary>
        private void picProjectImage_DragDrop(object sender, DragEventArgs e)
        {
            string[] Filenames = (string[])e.Data.GetData(DataFormats.FileDrop);
            foreach (var Filename in Filenames)
            {
                var ext = Path.GetExtension(Filename) ?? "";

                if (Resources.RS_BildDateienBMP.Contains(ext))
                {
                    m_ImagePath = Filename;
                    if (File.Exists(m_ImagePath))
                    {
                        Data.Projektabbildung.Value = Image.FromFile(m_ImagePath);
                    }
                    UpdateProjectImage();
                    break;
                }
            }
        }

        #endregion Private Methods

        #region Dispose

        /// <summary>
        /// Disposes the designer component container, which holds the tooltip, before the base
        /// disposal.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion Dispose

        #region Designer generated code

        /// <summary>
        /// Builds the table layout and attaches the handlers: txtLong_Validating for the title, and
        /// txtShort_Validating for the other text editors. Each BeginInit and SuspendLayout above
        /// is paired with an EndInit or ResumeLayout at the end.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(ucProject));
            openFileDialog = new OpenFileDialog();
            toolTip = new ToolTip(components);
            picMergeAddress = new PictureBox();
            tlpMain = new TableLayoutPanel();
            lblProjectTitle = new Label();
            txtProjectTitle = new UltraTextEditor();
            lblProjectNumber = new Label();
            lblCommissioningDate = new Label();
            lblEditor = new Label();
            lblCustomer = new Label();
            lblSiteHeader = new Label();
            lblCountry = new Label();
            cboCountry = new ComboBox();
            lblStreet = new Label();
            txtStreet = new UltraTextEditor();
            lblZipCode = new Label();
            tlpZipCode = new TableLayoutPanel();
            txtZipCode = new UltraTextEditor();
            btnZipSearch = new Button();
            lblCity = new Label();
            txtCity = new UltraTextEditor();
            lblState = new Label();
            txtState = new UltraTextEditor();
            fteAddress = new UltraFormattedTextEditor();
            lblDescription = new Label();
            fteDescription = new UltraFormattedTextEditor();
            lblImage = new Label();
            picProjectImage = new UltraPictureBox();
            tlpImageButtons = new TableLayoutPanel();
            btnLoadImage = new Button();
            btnDeleteImage = new Button();
            txtEditor = new UltraTextEditor();
            txtProjectNumber = new UltraTextEditor();
            tlpAddressHeader = new TableLayoutPanel();
            lblAddress = new Label();
            btnEditCustomer = new Button();
            dteCommissioningDate = new UltraDateTimeEditor();
            ((System.ComponentModel.ISupportInitialize)(picMergeAddress)).BeginInit();
            tlpMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(txtProjectTitle)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(txtStreet)).BeginInit();
            tlpZipCode.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(txtZipCode)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(txtCity)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(txtState)).BeginInit();
            tlpImageButtons.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(txtEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(txtProjectNumber)).BeginInit();
            tlpAddressHeader.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(dteCommissioningDate)).BeginInit();
            SuspendLayout();
            // 
            // openFileDialog
            // 
            this.openFileDialog.FileName = "openFileDialog";
            // 
            // picMergeAddress
            // 
            this.picMergeAddress.Cursor = Cursors.Hand;
            resources.ApplyResources(this.picMergeAddress, "picMergeAddress");
            this.picMergeAddress.Image = Images.datenabgleich;
            this.picMergeAddress.Name = "picMergeAddress";
            this.picMergeAddress.TabStop = false;
            this.toolTip.SetToolTip(this.picMergeAddress, resources.GetString("picMergeAddress.ToolTip"));
            this.picMergeAddress.Click += this.picMergeAddress_Click;
            // 
            // tlpMain
            // 
            resources.ApplyResources(this.tlpMain, "tlpMain");
            this.tlpMain.Controls.Add(this.lblProjectTitle, 4, 6);
            this.tlpMain.Controls.Add(this.txtProjectTitle, 5, 6);
            this.tlpMain.Controls.Add(this.lblProjectNumber, 1, 2);
            this.tlpMain.Controls.Add(this.lblCommissioningDate, 4, 3);
            this.tlpMain.Controls.Add(this.lblEditor, 1, 3);
            this.tlpMain.Controls.Add(this.lblCustomer, 4, 2);
            this.tlpMain.Controls.Add(this.lblSiteHeader, 1, 5);
            this.tlpMain.Controls.Add(this.lblCountry, 1, 6);
            this.tlpMain.Controls.Add(this.cboCountry, 2, 6);
            this.tlpMain.Controls.Add(this.lblStreet, 1, 7);
            this.tlpMain.Controls.Add(this.txtStreet, 2, 7);
            this.tlpMain.Controls.Add(this.lblZipCode, 1, 8);
            this.tlpMain.Controls.Add(this.tlpZipCode, 2, 8);
            this.tlpMain.Controls.Add(this.lblCity, 1, 9);
            this.tlpMain.Controls.Add(this.txtCity, 2, 9);
            this.tlpMain.Controls.Add(this.lblState, 1, 10);
            this.tlpMain.Controls.Add(this.txtState, 2, 10);
            this.tlpMain.Controls.Add(this.fteAddress, 2, 11);
            this.tlpMain.Controls.Add(this.lblDescription, 4, 7);
            this.tlpMain.Controls.Add(this.fteDescription, 5, 7);
            this.tlpMain.Controls.Add(this.lblImage, 4, 9);
            this.tlpMain.Controls.Add(this.picProjectImage, 5, 9);
            this.tlpMain.Controls.Add(this.tlpImageButtons, 5, 13);
            this.tlpMain.Controls.Add(this.txtEditor, 2, 3);
            this.tlpMain.Controls.Add(this.txtProjectNumber, 2, 2);
            this.tlpMain.Controls.Add(this.tlpAddressHeader, 1, 11);
            this.tlpMain.Controls.Add(this.btnEditCustomer, 5, 2);
            this.tlpMain.Controls.Add(this.dteCommissioningDate, 5, 3);
            this.tlpMain.Name = "tlpMain";
            // 
            // lblProjectTitle
            // 
            resources.ApplyResources(this.lblProjectTitle, "lblProjectTitle");
            this.lblProjectTitle.Name = "lblProjectTitle";
            // 
            // txtProjectTitle
            // 
            resources.ApplyResources(this.txtProjectTitle, "txtProjectTitle");
            this.txtProjectTitle.Name = "txtProjectTitle";
            this.txtProjectTitle.Validating += this.txtLong_Validating;
            // 
            // lblProjectNumber
            // 
            resources.ApplyResources(this.lblProjectNumber, "lblProjectNumber");
            this.lblProjectNumber.Name = "lblProjectNumber";
            // 
            // lblCommissioningDate
            // 
            resources.ApplyResources(this.lblCommissioningDate, "lblCommissioningDate");
            this.lblCommissioningDate.Name = "lblCommissioningDate";
            // 
            // lblEditor
            // 
            resources.ApplyResources(this.lblEditor, "lblEditor");
            this.lblEditor.Name = "lblEditor";
            // 
            // lblCustomer
            // 
            resources.ApplyResources(this.lblCustomer, "lblCustomer");
            this.lblCustomer.ForeColor = Color.Black;
            this.lblCustomer.Name = "lblCustomer";
            // 
            // lblSiteHeader
            // 
            resources.ApplyResources(this.lblSiteHeader, "lblSiteHeader");
            this.tlpMain.SetColumnSpan(this.lblSiteHeader, 2);
            this.lblSiteHeader.Name = "lblSiteHeader";
            // 
            // lblCountry
            // 
            resources.ApplyResources(this.lblCountry, "lblCountry");
            this.lblCountry.Name = "lblCountry";
            // 
            // cboCountry
            // 
            this.cboCountry.DisplayMember = "Name";
            resources.ApplyResources(this.cboCountry, "cboCountry");
            this.cboCountry.FormattingEnabled = true;
            this.cboCountry.Name = "cboCountry";
            this.cboCountry.SelectedIndexChanged += this.cboCountry_SelectedIndexChanged;
            // 
            // lblStreet
            // 
            resources.ApplyResources(this.lblStreet, "lblStreet");
            this.lblStreet.Name = "lblStreet";
            // 
            // txtStreet
            // 
            resources.ApplyResources(this.txtStreet, "txtStreet");
            this.txtStreet.Name = "txtStreet";
            this.txtStreet.Validating += this.txtShort_Validating;
            // 
            // lblZipCode
            // 
            resources.ApplyResources(this.lblZipCode, "lblZipCode");
            this.lblZipCode.Name = "lblZipCode";
            // 
            // tlpZipCode
            // 
            resources.ApplyResources(this.tlpZipCode, "tlpZipCode");
            this.tlpZipCode.Controls.Add(this.txtZipCode, 0, 0);
            this.tlpZipCode.Controls.Add(this.btnZipSearch, 1, 0);
            this.tlpZipCode.Name = "tlpZipCode";
            // 
            // txtZipCode
            // 
            resources.ApplyResources(this.txtZipCode, "txtZipCode");
            this.txtZipCode.Name = "txtZipCode";
            this.txtZipCode.Validating += this.txtShort_Validating;
            // 
            // btnZipSearch
            // 
            this.btnZipSearch.Image = Images.suche;
            resources.ApplyResources(this.btnZipSearch, "btnZipSearch");
            this.btnZipSearch.Name = "btnZipSearch";
            this.btnZipSearch.UseVisualStyleBackColor = true;
            this.btnZipSearch.Click += this.btnZipSearch_Click;
            // 
            // lblCity
            // 
            resources.ApplyResources(this.lblCity, "lblCity");
            this.lblCity.Name = "lblCity";
            // 
            // txtCity
            // 
            resources.ApplyResources(this.txtCity, "txtCity");
            this.txtCity.Name = "txtCity";
            this.txtCity.Validating += this.txtShort_Validating;
            // 
            // lblState
            // 
            resources.ApplyResources(this.lblState, "lblState");
            this.lblState.Name = "lblState";
            // 
            // txtState
            // 
            resources.ApplyResources(this.txtState, "txtState");
            this.txtState.Name = "txtState";
            this.txtState.Validating += this.txtShort_Validating;
            // 
            // fteAddress
            // 
            resources.ApplyResources(this.fteAddress, "fteAddress");
            this.fteAddress.Name = "fteAddress";
            this.tlpMain.SetRowSpan(this.fteAddress, 3);
            // 
            // lblDescription
            // 
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            // 
            // fteDescription
            // 
            resources.ApplyResources(this.fteDescription, "fteDescription");
            this.fteDescription.Name = "fteDescription";
            this.tlpMain.SetRowSpan(this.fteDescription, 2);
            // 
            // lblImage
            // 
            resources.ApplyResources(this.lblImage, "lblImage");
            this.lblImage.Name = "lblImage";
            // 
            // picProjectImage
            // 
            ((System.Windows.Forms.Control)(picProjectImage)).AllowDrop = true;
            this.picProjectImage.BorderShadowColor = Color.Empty;
            this.picProjectImage.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            resources.ApplyResources(this.picProjectImage, "picProjectImage");
            ((System.Windows.Forms.Control)(picProjectImage)).Name = "picProjectImage";
            this.tlpMain.SetRowSpan(this.picProjectImage, 4);
            ((Control)(picProjectImage)).DragDrop += this.picProjectImage_DragDrop;
            ((Control)(picProjectImage)).DragEnter += this.picProjectImage_DragEnter;
            // 
            // tlpImageButtons
            // 
            resources.ApplyResources(this.tlpImageButtons, "tlpImageButtons");
            this.tlpImageButtons.Controls.Add(this.btnLoadImage, 0, 0);
            this.tlpImageButtons.Controls.Add(this.btnDeleteImage, 1, 0);
            this.tlpImageButtons.Name = "tlpImageButtons";
            // 
            // btnLoadImage
            // 
            this.btnLoadImage.Image = Images.projekt_oeffnen;
            resources.ApplyResources(this.btnLoadImage, "btnLoadImage");
            this.btnLoadImage.Name = "btnLoadImage";
            this.btnLoadImage.UseVisualStyleBackColor = true;
            this.btnLoadImage.Click += this.btnLoadImage_Click;
            // 
            // btnDeleteImage
            // 
            this.btnDeleteImage.Image = Images.loeschen;
            resources.ApplyResources(this.btnDeleteImage, "btnDeleteImage");
            this.btnDeleteImage.Name = "btnDeleteImage";
            this.btnDeleteImage.TabStop = false;
            this.btnDeleteImage.UseVisualStyleBackColor = true;
            this.btnDeleteImage.Click += this.btnDeleteImage_Click;
            // 
            // txtEditor
            // 
            resources.ApplyResources(this.txtEditor, "txtEditor");
            this.txtEditor.Name = "txtEditor";
            this.txtEditor.Validating += this.txtShort_Validating;
            // 
            // txtProjectNumber
            // 
            resources.ApplyResources(this.txtProjectNumber, "txtProjectNumber");
            this.txtProjectNumber.Name = "txtProjectNumber";
            this.txtProjectNumber.Validating += this.txtShort_Validating;
            // 
            // tlpAddressHeader
            // 
            resources.ApplyResources(this.tlpAddressHeader, "tlpAddressHeader");
            this.tlpAddressHeader.Controls.Add(this.picMergeAddress, 1, 0);
            this.tlpAddressHeader.Controls.Add(this.lblAddress, 0, 0);
            this.tlpAddressHeader.Name = "tlpAddressHeader";
            // 
            // lblAddress
            // 
            resources.ApplyResources(this.lblAddress, "lblAddress");
            this.lblAddress.Name = "lblAddress";
            // 
            // btnEditCustomer
            // 
            resources.ApplyResources(this.btnEditCustomer, "btnEditCustomer");
            this.btnEditCustomer.Image = Images.bearbeiten;
            this.btnEditCustomer.Name = "btnEditCustomer";
            this.btnEditCustomer.UseVisualStyleBackColor = true;
            this.btnEditCustomer.Click += this.btnEditCustomer_Click;
            // 
            // dteCommissioningDate
            // 
            resources.ApplyResources(this.dteCommissioningDate, "dteCommissioningDate");
            this.dteCommissioningDate.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.dteCommissioningDate.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.System;
            this.dteCommissioningDate.Name = "dteCommissioningDate";
            this.dteCommissioningDate.ValueChanged += this.dteCommissioningDate_ValueChanged;
            // 
            // ucProject
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.Window;
            this.Controls.Add(this.tlpMain);
            this.Name = "ucProject";
            this.Tag = "ContractControl";
            ((System.ComponentModel.ISupportInitialize)(picMergeAddress)).EndInit();
            tlpMain.ResumeLayout(false);
            tlpMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(txtProjectTitle)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(txtStreet)).EndInit();
            tlpZipCode.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(txtZipCode)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(txtCity)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(txtState)).EndInit();
            tlpImageButtons.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(txtEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(txtProjectNumber)).EndInit();
            tlpAddressHeader.ResumeLayout(false);
            tlpAddressHeader.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(dteCommissioningDate)).EndInit();
            ResumeLayout(false);
        }

        #endregion
    }
}
