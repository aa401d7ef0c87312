/*
 * A WinForms editor for the basic data of a database record, driven entirely by a
 * DBBasicDataViewModel. Initialize reads ViewModel at once, so the caller must set ViewModel
 * first. Initialize fills the certificate lists and the company combo, binds the name and
 * description to the view model, and then applies read-only mode. Certificates move between the
 * available and selected lists through the view model's add and remove delegates. After each move
 * both lists are rebuilt from the view model's dictionaries and the button states are recomputed.
 */
#region Using Directives
using System;
using System.Linq.Expressions;
using System.Drawing;
using System.ServiceModel;
using System.Windows.Forms;

using SWF = System.Windows.Forms;
using Microsoft.Win32;

using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTree;

using QuareTix.Common;
using QuareTix.Common.BinFiles;
using QuareTix.Common.Forms;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.CAD;
using QuareTix.PV;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Main;
using QuareTix.PV.IoC;
using QuareTix.PV.Contracts;
using QuareTix.PV.Serialization;

#endregion

namespace QuareTix.PV.Main.GUI
{
    public class UserControlDBGrundDaten : UserControl, IDbEditView<DBBasicDataViewModel>
    {
        #region Fields

        private System.ComponentModel.IContainer components = null;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor tName;
        private System.Windows.Forms.ComboBox comboBoxCompany;
        private Infragistics.Win.Misc.UltraLabel labelName;
        private Infragistics.Win.Misc.UltraLabel labelCompany;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
        private System.Windows.Forms.CheckBox checkBoxDiscontinued;
        private System.Windows.Forms.Label labelUpdate;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelCertificates;
        private System.Windows.Forms.Label labelSelectedCertificates;
        private System.Windows.Forms.ListBox ListBoxProducts;
        private System.Windows.Forms.Label labelAvailableCertificates;
        private Infragistics.Win.Misc.UltraButton btnRem;
        private Infragistics.Win.Misc.UltraButton btnAdd;
        private System.Windows.Forms.Label labelDescription;
        private System.Windows.Forms.ListBox ListBoxCertificates;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor tDateTimeUpdate;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor tDescription;
        private System.Windows.Forms.Button btnNewCompany;

        #endregion

        #region Public Methods and Constructors

        /// <summary>
        ///  default constructor
        /// </summary>
        public UserControlDBGrundDaten()
        {
            // Speziell für grafischen Formulareditor
            InitializeComponent();

            // Runs after InitializeComponent so that GuiConfig sees the controls that have already
            // been created.
            GuiConfig.Instance.ConfigureControls(this);
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Every method and handler dereferences this, so it must be non-null before Initialize or
        /// any user event.
        /// </summary>
        public DBBasicDataViewModel ViewModel { get; set; }

        #endregion

        #region Public Methods and Operators

        public void Initialize()
        {
            UpdateView();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Replaced with a fresh source over SelectedCertificates on each UpdateCertificates call.
        /// </summary>
        BindingSource SelectedBindingSource { get; set; }

        /// <summary>
        /// Toggles Enabled on every non-Label control that GuiConfig.GetAllControls returns.
        /// tDateTimeUpdate stays disabled in both modes because it only displays UpdatedAt. In edit
        /// mode the loop enables Add and Remove unconditionally, so OnSelectedProductsChanged is
        /// called to re-derive their state from the list counts.
        /// </summary>
        void SetControlsReadOnly(bool value)
        {
            var controls = GuiConfig.GetAllControls(this);
            foreach (Control ctrl in controls)
            {
                if (ctrl is Label)
                {
                    continue;
                }
                ctrl.Enabled = !value;
            }
            tDateTimeUpdate.Enabled = false;

            if (!value)
            {
                OnSelectedProductsChanged();
            }
        }

        /// <summary>
        /// Enables a button only when its source list has entries; for example, with 0 available
        /// certificates Add is disabled.
        /// </summary>
        void OnSelectedProductsChanged()
        {
            btnAdd.Enabled = ViewModel.AvailableCertificates.Count > 0;
            btnRem.Enabled = ViewModel.SelectedCertificates.Count > 0;
        }

        void UpdateView()
        {
            if (ViewModel.AvailableCertificates.Count > 0)
            {
                // Under Mono a BindingSource over an empty dictionary throws.
                ListBoxProducts.DataSource = new BindingSource(ViewModel.AvailableCertificates, null);
                ListBoxProducts.DisplayMember = "Value";
                ListBoxProducts.ValueMember = "Key";
            }

            UpdateCertificates();

            // The check box shows the inverse of Discontinued: ticked means the record is still
            // active. OnDiscontinuedChecked writes the value back inverted the same way.
            checkBoxDiscontinued.Checked = !ViewModel.Discontinued;
            tDateTimeUpdate.Text = ViewModel.UpdatedAt.ToInvString();

            // Two-way bindings on the view model properties named by the expressions, so text
            // edits flow straight into the view model.
            tDescription.DataBindings.Add(new Binding("Text", ViewModel, ViewModel.FieldName(x => x.Description)));
            tName.DataBindings.Add(new Binding("Text", ViewModel, ViewModel.FieldName(x => x.Name)));

            UpdateCompanies();
            SetControlsReadOnly(ViewModel.ReadOnly);
        }

        void UpdateCompanies()
        {
            // Detaches the old list first so the combo reloads cleanly, for example after a new
            // company was added.
            comboBoxCompany.DataSource = null;

            BindingSource bs = new BindingSource(ViewModel.AvailableCompanies, null);

            comboBoxCompany.DataSource = new BindingSource(ViewModel.AvailableCompanies, null);
            comboBoxCompany.DisplayMember = "Value";
            comboBoxCompany.ValueMember = "Key";

            // Selects the entry whose Key equals the view model's current company id.
            comboBoxCompany.SelectedValue = ViewModel.CompanyID;
        }

        void UpdateCertificates()
        {
            // An empty dictionary leaves the list unbound and blank. The display and value members
            // are set before the new source is attached.
            ListBoxCertificates.DataSource = null;
            if (ViewModel.SelectedCertificates.Count != 0)
            {
                ListBoxCertificates.DisplayMember = "Value";
                ListBoxCertificates.ValueMember = "Key";

                SelectedBindingSource = new BindingSource(ViewModel.SelectedCertificates, null);
                ListBoxCertificates.DataSource = SelectedBindingSource;
            }

            ListBoxProducts.DataSource = null;
            if (ViewModel.AvailableCertificates.Count != 0)
            {
                ListBoxProducts.DisplayMember = "Value";
                ListBoxProducts.ValueMember = "Key";
                ListBoxProducts.DataSource = new BindingSource(ViewModel.AvailableCertificates, null);
            }
        }

        void OnNewManufacturer(object sender, EventArgs e)
        {
            if (null != ViewModel.NewCompanyCommand)
            {
                ViewModel.NewCompanyCommand.Execute(null);
            }

            // Reloads the companies even when no command is present, so any company the command
            // added appears in the combo.
            UpdateCompanies();
        }

        void OnDiscontinuedChecked(object sender, EventArgs e)
        {
            // Wired to Click rather than CheckedChanged, so the assignment to Checked in
            // UpdateView does not write back to the view model.
            ViewModel.Discontinued = !checkBoxDiscontinued.Checked;
        }

        void OnComboBoxSelectedValueChanged(object sender, EventArgs e)
        {
            // The Focused check stops the SelectedValueChanged events raised while UpdateCompanies
            // rebinds from overwriting companyID; only a change made by the user is stored. The
            // selected Key is parsed as a Guid through its string form.
            if (comboBoxCompany.Focused)
            {
                ViewModel.companyID = new Guid(comboBoxCompany.SelectedValue.ToString());
            }
        }

        void OnAddCertificate(object sender, EventArgs e)
        {
            // Passes the Key of the highlighted available certificate to the view model with a
            // null sender, then rebuilds both lists.
            object selected = ListBoxProducts.SelectedValue;
            ViewModel.AddCertificationDelegate(null, selected);
            UpdateCertificates();
            OnSelectedProductsChanged();
        }

        void OnRemCertificate(object sender, EventArgs e)
        {
            // Mirror of OnAddCertificate, acting on the highlighted entry of the selected list.
            object selected = ListBoxCertificates.SelectedValue;
            ViewModel.RemoveCertificationDelegate(null, selected);
            UpdateCertificates();
            OnSelectedProductsChanged();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Component Designer generated code

        /// <summary>
        /// Designer layout. It applies localized resources, places the controls in the two table
        /// layouts, and wires the Click and SelectedValueChanged handlers that the methods above
        /// rely on.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlDBGrundDaten));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            this.tName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.comboBoxCompany = new System.Windows.Forms.ComboBox();
            this.labelName = new Infragistics.Win.Misc.UltraLabel();
            this.labelCompany = new Infragistics.Win.Misc.UltraLabel();
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.btnNewCompany = new System.Windows.Forms.Button();
            this.tableLayoutPanelCertificates = new System.Windows.Forms.TableLayoutPanel();
            this.ListBoxProducts = new System.Windows.Forms.ListBox();
            this.ListBoxCertificates = new System.Windows.Forms.ListBox();
            this.btnAdd = new Infragistics.Win.Misc.UltraButton();
            this.btnRem = new Infragistics.Win.Misc.UltraButton();
            this.labelSelectedCertificates = new System.Windows.Forms.Label();
            this.labelAvailableCertificates = new System.Windows.Forms.Label();
            this.labelUpdate = new System.Windows.Forms.Label();
            this.tDateTimeUpdate = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.labelDescription = new System.Windows.Forms.Label();
            this.checkBoxDiscontinued = new System.Windows.Forms.CheckBox();
            this.tDescription = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            ((System.ComponentModel.ISupportInitialize)(this.tName)).BeginInit();
            this.tableLayoutPanelMain.SuspendLayout();
            this.tableLayoutPanelCertificates.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tDateTimeUpdate)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tDescription)).BeginInit();
            this.SuspendLayout();
            // 
            // tName
            // 
            resources.ApplyResources(this.tName, "tName");
            this.tName.MaxLength = 255;
            this.tName.Name = "tName";
            // 
            // comboBoxCompany
            // 
            resources.ApplyResources(this.comboBoxCompany, "comboBoxCompany");
            this.comboBoxCompany.FormattingEnabled = true;
            this.comboBoxCompany.Name = "comboBoxCompany";
            this.comboBoxCompany.Tag = "Company";
            this.comboBoxCompany.SelectedValueChanged += new System.EventHandler(this.OnComboBoxSelectedValueChanged);
            // 
            // labelName
            // 
            resources.ApplyResources(this.labelName, "labelName");
            resources.ApplyResources(appearance1, "appearance1");
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            appearance1.ForceApplyResources = "FontData|";
            this.labelName.Appearance = appearance1;
            this.labelName.Name = "labelName";
            // 
            // labelCompany
            // 
            resources.ApplyResources(this.labelCompany, "labelCompany");
            resources.ApplyResources(appearance2, "appearance2");
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            appearance2.ForceApplyResources = "FontData|";
            this.labelCompany.Appearance = appearance2;
            this.labelCompany.Name = "labelCompany";
            // 
            // tableLayoutPanelMain
            // 
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.btnNewCompany, 3, 1);
            this.tableLayoutPanelMain.Controls.Add(this.labelCompany, 1, 1);
            this.tableLayoutPanelMain.Controls.Add(this.labelName, 1, 2);
            this.tableLayoutPanelMain.Controls.Add(this.tableLayoutPanelCertificates, 1, 9);
            this.tableLayoutPanelMain.Controls.Add(this.tName, 2, 2);
            this.tableLayoutPanelMain.Controls.Add(this.labelUpdate, 1, 3);
            this.tableLayoutPanelMain.Controls.Add(this.tDateTimeUpdate, 2, 3);
            this.tableLayoutPanelMain.Controls.Add(this.labelDescription, 1, 4);
            this.tableLayoutPanelMain.Controls.Add(this.checkBoxDiscontinued, 2, 7);
            this.tableLayoutPanelMain.Controls.Add(this.tDescription, 2, 4);
            this.tableLayoutPanelMain.Controls.Add(this.comboBoxCompany, 2, 1);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // btnNewCompany
            // 
            resources.ApplyResources(this.btnNewCompany, "btnNewCompany");
            this.btnNewCompany.Image = Images.bearbeiten;
            this.btnNewCompany.Name = "btnNewCompany";
            this.btnNewCompany.Tag = "";
            this.btnNewCompany.UseVisualStyleBackColor = true;
            this.btnNewCompany.Click += new System.EventHandler(this.OnNewManufacturer);
            // 
            // tableLayoutPanelCertificates
            // 
            resources.ApplyResources(this.tableLayoutPanelCertificates, "tableLayoutPanelCertificates");
            this.tableLayoutPanelMain.SetColumnSpan(this.tableLayoutPanelCertificates, 3);
            this.tableLayoutPanelCertificates.Controls.Add(this.ListBoxProducts, 0, 1);
            this.tableLayoutPanelCertificates.Controls.Add(this.ListBoxCertificates, 2, 1);
            this.tableLayoutPanelCertificates.Controls.Add(this.btnAdd, 1, 1);
            this.tableLayoutPanelCertificates.Controls.Add(this.btnRem, 1, 2);
            this.tableLayoutPanelCertificates.Controls.Add(this.labelSelectedCertificates, 2, 0);
            this.tableLayoutPanelCertificates.Controls.Add(this.labelAvailableCertificates, 0, 0);
            this.tableLayoutPanelCertificates.Name = "tableLayoutPanelCertificates";
            this.tableLayoutPanelMain.SetRowSpan(this.tableLayoutPanelCertificates, 3);
            // 
            // ListBoxProducts
            // 
            resources.ApplyResources(this.ListBoxProducts, "ListBoxProducts");
            this.ListBoxProducts.FormattingEnabled = true;
            this.ListBoxProducts.Name = "ListBoxProducts";
            this.tableLayoutPanelCertificates.SetRowSpan(this.ListBoxProducts, 3);
            // 
            // ListBoxCertificates
            // 
            resources.ApplyResources(this.ListBoxCertificates, "ListBoxCertificates");
            this.ListBoxCertificates.FormattingEnabled = true;
            this.ListBoxCertificates.Name = "ListBoxCertificates";
            this.tableLayoutPanelCertificates.SetRowSpan(this.ListBoxCertificates, 3);
            // 
            // btnAdd
            // 
            resources.ApplyResources(this.btnAdd, "btnAdd");
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Click += new System.EventHandler(this.OnAddCertificate);
            // 
            // btnRem
            // 
            resources.ApplyResources(this.btnRem, "btnRem");
            this.btnRem.Name = "btnRem";
            this.btnRem.Click += new System.EventHandler(this.OnRemCertificate);
            // 
            // labelSelectedCertificates
            // 
            resources.ApplyResources(this.labelSelectedCertificates, "labelSelectedCertificates");
            this.labelSelectedCertificates.Name = "labelSelectedCertificates";
            // 
            // labelAvailableCertificates
            // 
            resources.ApplyResources(this.labelAvailableCertificates, "labelAvailableCertificates");
            this.labelAvailableCertificates.Name = "labelAvailableCertificates";
            // 
            // labelUpdate
            // 
            resources.ApplyResources(this.labelUpdate, "labelUpdate");
            this.labelUpdate.Name = "labelUpdate";
            // 
            // tDateTimeUpdate
            // 
            resources.ApplyResources(this.tDateTimeUpdate, "tDateTimeUpdate");
            this.tDateTimeUpdate.MaxLength = 255;
            this.tDateTimeUpdate.Name = "tDateTimeUpdate";
            // 
            // labelDescription
            // 
            resources.ApplyResources(this.labelDescription, "labelDescription");
            this.labelDescription.Name = "labelDescription";
            // 
            // checkBoxDiscontinued
            // 
            resources.ApplyResources(this.checkBoxDiscontinued, "checkBoxDiscontinued");
            this.checkBoxDiscontinued.Name = "checkBoxDiscontinued";
            this.checkBoxDiscontinued.UseVisualStyleBackColor = true;
            this.checkBoxDiscontinued.Click += new System.EventHandler(this.OnDiscontinuedChecked);
            // 
            // tDescription
            // 
            resources.ApplyResources(this.tDescription, "tDescription");
            this.tDescription.MaxLength = 1024;
            this.tDescription.Name = "tDescription";
            this.tableLayoutPanelMain.SetRowSpan(this.tDescription, 3);
            // 
            // UserControlDBGrundDaten
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.Name = "UserControlDBGrundDaten";
            ((System.ComponentModel.ISupportInitialize)(this.tName)).EndInit();
            this.tableLayoutPanelMain.ResumeLayout(false);
            this.tableLayoutPanelMain.PerformLayout();
            this.tableLayoutPanelCertificates.ResumeLayout(false);
            this.tableLayoutPanelCertificates.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tDateTimeUpdate)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tDescription)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
