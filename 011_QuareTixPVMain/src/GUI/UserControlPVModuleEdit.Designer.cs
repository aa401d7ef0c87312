using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.FormattedLinkLabel;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinChart;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTabControl;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.GUI
{
    public partial class UserControlPVModuleEdit : UserControl, IDbEditView<DbPvModuleViewModel>
    {
        #region Member

        /// <summary>
        /// Used when the view is readonly.
        /// </summary>
        private readonly Color _readOnlyBackColor;

        /// <summary>
        /// Used when the view is readonly.
        /// </summary>
        private readonly Color _readOnlyColor;

        private IContainer components = null;
        private UltraTabControl tabControlPVModuleEdit;
        private UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        private UltraTabPageControl ultraTabPageControl1;
        private UltraTabPageControl ultraTabPageControl2;
        private UltraTabPageControl ultraTabPageControl3;
        private UltraTabPageControl ultraTabPageControl4;
        private UltraTabPageControl ultraTabPageControl5;
        private UltraTabPageControl ultraTabPageControl6;
        private UltraTabPageControl ultraTabPageControl7;
        private TableLayoutPanel tableLayoutPanel1;
        private UltraNumericEditor ultraNumericEditor1;
        private UltraNumericEditor ultraNumericEditor2;
        private UltraNumericEditor ultraNumericEditor3;
        private UltraLabel ultraLabel1;
        private UltraLabel ultraLabel2;
        private UltraLabel ultraLabel3;
        private UltraLabel ultraLabel4;
        private UltraLabel ultraLabel5;
        private UltraNumericEditor ultraNumericEditor4;
        private UltraLabel ultraLabel6;
        private UltraNumericEditor ultraNumericEditor5;
        private TableLayoutPanel tableLayoutPanel2;
        private UltraLabel ultraLabel7;
        private UltraLabel ultraLabel8;
        private UltraLabel ultraLabel9;
        private UltraLabel ultraLabel10;
        private CheckBox checkBox1;
        private ComboBox comboBox1;
        private RadioButton radioButton1;
        private RadioButton radioButton2;
        private UltraNumericEditor ultraNumericEditor6;
        private UltraNumericEditor ultraNumericEditor7;
        private TableLayoutPanel tableLayoutPanel3;
        private UltraNumericEditor ultraNumericEditor8;
        private UltraNumericEditor ultraNumericEditor9;
        private UltraNumericEditor ultraNumericEditor10;
        private UltraNumericEditor ultraNumericEditor11;
        private UltraNumericEditor ultraNumericEditor12;
        private UltraLabel ultraLabel11;
        private UltraNumericEditor ultraNumericEditor13;
        private UltraLabel ultraLabel12;
        private UltraLabel ultraLabel13;
        private UltraLabel ultraLabel14;
        private UltraLabel lblFillFactor;
        private UltraLabel ultraLabel15;
        private UltraLabel ultraLabel16;
        private UltraLabel ultraLabel17;
        private UltraLabel ultraLabel18;
        private TableLayoutPanel tableLayoutPanel4;
        private UltraLabel ultraLabel19;
        private UltraLabel ultraLabel20;
        private UltraLabel ultraLabel21;
        private UltraLabel ultraLabel22;
        private UltraLabel ultraLabel23;
        private UltraLabel ultraLabel24;
        private UltraLabel ultraLabel25;
        private CheckBox checkBox2;
        private UltraLabel lblUmpp;
        private UltraLabel lblUoc;
        private UltraLabel lblStandardFillFaktor;
        private UltraLabel lblIMpp;
        private UltraLabel lblISc;
        private UltraLabel lblEta1000;
        private UltraLabel ultraLabel26;
        private TableLayoutPanel tableLayoutPanel5;
        private UltraLabel ultraLabel27;
        private UltraNumericEditor ultraNumericEditor14;
        private UltraLabel ultraLabel28;
        private UltraLabel ultraLabel29;
        private UltraLabel ultraLabel30;
        private UltraLabel ultraLabel31;
        private UltraLabel ultraLabel32;
        private UltraLabel ultraLabel33;
        private UltraGroupBox ultraGroupBox1;
        private TableLayoutPanel tableLayoutPanel6;
        private RadioButton radioButton3;
        private UltraNumericEditor ultraNumericEditor15;
        private UltraNumericEditor num_AOI_Bypassdiode;
        private RadioButton radioButton4;
        private UltraGroupBox ultraGroupBox2;
        private TableLayoutPanel tableLayoutPanel7;
        private RadioButton radioButton5;
        private RadioButton radioButton6;
        private UltraNumericEditor ultraNumericEditor16;
        private UltraNumericEditor IscDt;
        private UltraLabel ultraLabel34;
        private UltraNumericEditor ultraNumericEditor17;
        private UltraNumericEditor ultraNumericEditor18;
        private UltraNumericEditor ultraNumericEditor19;
        private UltraNumericEditor ultraNumericEditor20;
        private UltraNumericEditor ultraNumericEditor21;
        private TableLayoutPanel tableLayoutPanel8;
        private UltraTabControl ultraTabControl1;
        private UltraTabSharedControlsPage ultraTabSharedControlsPage2;
        private UltraTabPageControl ultraTabPageControl8;
        private UltraTabPageControl ultraTabPageControl9;
        private UltraTabPageControl ultraTabPageControl10;
        private UltraTabPageControl ultraTabPageControl11;
        private TableLayoutPanel tableLayoutPanel9;
        private RadioButton radioButton7;
        private RadioButton radioButton8;
        private RadioButton radioButton9;
        private UltraNumericEditor ultraNumericEditor22;
        private UltraNumericEditor ultraNumericEditor23;
        private UltraNumericEditor ultraNumericEditor24;
        private UltraNumericEditor ultraNumericEditor25;
        private UltraLabel ultraLabel35;
        private CheckBox checkBox3;
        private UltraPictureBox PictureBoxBabnIam;
        private UltraPictureBox pictureBoxAbbieugungswinkel;
        private UltraChart ultraChart1;
        private ComboBox comboBox_kBestimmung;
        private UltraLabel ultraLabel36;
        private UltraLabel ultraLabel37;
        private ComboBox comboBox2;
        private UltraPanel ultraPanel1;
        private TableLayoutPanel tableLayoutPanel10;
        private UltraLabel ultraLabel38;
        private UltraNumericEditor num_Ir;
        private UltraLabel ultraLabel39;
        private UltraNumericEditor num_Vr;
        private UltraLabel ultraLabel40;
        private UltraNumericEditor num_Pr;
        private UltraLabel ultraLabel41;
        private UltraLabel lblStandardFullLoad;
        private UltraLabel ultraLabel42;
        private UltraLabel ultraLabel43;
        private UltraLabel ultraLabel44;
        private UltraNumericEditor numEtaR;
        private UltraLabel ultraLabel45;
        private UltraNumericEditor numPr050;
        private UltraLabel ultraLabel46;
        private UltraLabel lblEtaVoll;
        private TableLayoutPanel tableLayoutPanel11;
        private UltraLabel lblCs2;
        private UltraLabel ultraLabel47;
        private UltraLabel lblRs;
        private UltraLabel ultraLabel48;
        private UltraLabel lbluPhoto1;
        private UltraLabel lbluPhoto2;
        private UltraLabel lblCs1;
        private UltraLabel lblRp;
        private UltraLabel ultraLabel49;
        private UltraLabel lblIOff;
        private UltraLabel ultraLabel50;
        private UltraLabel ultraLabel51;
        private UltraFormattedLinkLabel ultraFormattedLinkLabel1;
        private UltraFormattedLinkLabel ultraFormattedLinkLabel2;
        private UltraFormattedLinkLabel ultraFormattedLinkLabel3;
        private UltraFormattedLinkLabel ultraFormattedLinkLabel4;

        #endregion Member

        #region Konstruktoren

        public UserControlPVModuleEdit()
        {
             _readOnlyBackColor = System.Drawing.Color.White;
            _readOnlyColor = ColorsPV.Instance.RedFont;

            InitializeComponent();

            //Schrift und so konfigurieren wegen der Sprache usw..
            QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControls(this);

            SelectedTab_changed(ultraTabControl1.SelectedTab);
        }

        #endregion Konstruktoren

        #region Properties

        public Int32 ActivePage
        {
            get
            {

                return ultraTabControl1.Tabs.IndexOf(ultraTabControl1.SelectedTab);
            }
            set
            {
                ultraTabControl1.SelectedTab = ultraTabControl1.Tabs[value];
            }
        }

        /// <summary>
        /// Das Datenmodell welches im View angezeigt wird.
        /// </summary>
        public DbPvModuleViewModel ViewModel { get; set; }


        /// <summary>
        /// Schaltet alle Eingabefelder readonly.
        /// </summary>
        private new Boolean ReadOnly
        {
            get
            {
                return ViewModel.ReadOnly;
            }
            set
            {
                IEnumerable<Control> controls = GuiConfig.GetAllControls(this);

                foreach (var control in controls)
                {
                    if (control is Label || control is UltraLabel || control is UltraFormattedLinkLabel || control.HasChildren)
                    {
                    }
                    else
                    {
                        control.Enabled = !value;
                    }
                }
            }
        }

        /// <summary>
        /// Gibt die Id des Tabs im Eingabefenster zurück, die beim Öffnen aktiviert sein soll.
        /// </summary>
        public String TabID { get; set; }

        #endregion Properties

        #region Methoden

        public void EnablePartLoadGui()
        {
            Boolean value = ViewModel.StandardPartLoadOperation == false;

            comboBox_kBestimmung.SelectedIndex = value ? 1 : 0;
            num_Ir.Enabled = value;
            num_Vr.Enabled = value;
            num_Pr.Enabled = value;
            numEtaR.Enabled = value;
            numPr050.Enabled = value;
        }

        public void SetPartLoadLabels()
        {
            lblStandardFullLoad.Text = ViewModel.FillFactorPartLoadAsString();
            lblEtaVoll.Text = String.Format(Localization.Resources.UserControlPVModuleEdit_SetDbGui_EtaJ, ViewModel.Eta_PartLoad);

            if (ViewModel.Is2DModelPossible)
            {
               lblRs.Text = ViewModel.Rs.Value.ToString("N3");
               lblRp.Text = ViewModel.Rp.Value.ToString("N3");
               lblCs1.Text = ViewModel.CS1.Value.ToString("N3");
               lblCs2.Text = ViewModel.CS2.Value.ToString("N3");
               lbluPhoto1.Text = ViewModel.C1.Value.ToString("N3");
               lbluPhoto2.Text = ViewModel.C2.Value.ToString("N3");
               lblIOff.Text = ViewModel.Iph.Value.ToString("N3");

               
            }

        }

        public void SetStcLabels()
        {
            lblUmpp.Text = String.Format(Localization.Resources.UserControlPVModuleEdit_SetDbGui_UmppV, ViewModel.MPP_Voltage);
            lblUoc.Text = String.Format(Localization.Resources.UserControlPVModuleEdit_SetDbGui_UocV, ViewModel.OpenCircuitVoltage);
            lblFillFactor.Text = ViewModel.FillFactorStcAsString();
            lblStandardFillFaktor.Text = ViewModel.FillFactorStcAsString();
            lblIMpp.Text = String.Format(Localization.Resources.UserControlPVModuleEdit_SetDbGui_ImppA, ViewModel.MPP_Current);
            lblISc.Text = String.Format(Localization.Resources.UserControlPVModuleEdit_SetDbGui_IscA, ViewModel.ShortCircuitCurrent);
            lblEta1000.Text = String.Format(Localization.Resources.UserControlPVModuleEdit_SetDbGui_Eta1000h, ViewModel.Eta1000Stc);
        }

        public void Initialize()
        {
            SetMaxValueEin();
            SetMaxValueAus();
            SetMaxValuePos();
        }

        public void AddAllgemeineDatenUC(UserControlDBGrundDaten control)
        {
            ultraTabControl1.Tabs[0].TabPage.Controls.Add(control);
        }

        private Boolean isDefault(Guid guid)
        {
            if (guid == new Guid(@"{04F19CE6-E1B3-45ac-ADB1-A04DBC910FB4}")
                || guid == new Guid(@"{08A14F3C-2A8A-4c83-8B26-E3DC556EA005}")
                || guid == new Guid(@"{516E4228-36FC-47E9-8AE3-1402F508E0B1}")
                || guid == new Guid(@"{68E914CF-339C-41d4-8FD4-45580FCECCDB}")
                || guid == new Guid(@"{85F884CB-C2EC-4b9f-A66E-115A4A58A73F}")
                || guid == new Guid(@"{58F6F19C-DC78-409F-8BB4-58D1EC416518}"))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        private void ReadBindingValues(Control control)
        {
            foreach (Binding name in control.DataBindings)
            {
                name.ReadValue();
            }
        }

        private void SetTemperatureCoefficientEditors()
        {
            num_AOI_Bypassdiode.NumericType = NumericType.Double;
            num_AOI_Bypassdiode.MinValue = -9999f;
            num_AOI_Bypassdiode.MaxValue = 0;
            num_AOI_Bypassdiode.MaskInput = "-nnnn.nn";
            num_AOI_Bypassdiode.PromptChar = ' ';

            num_AOI_Bypassdiode.Enabled = false;
            IscDt.NumericType = NumericType.Double;
            IscDt.MinValue = -10f;
            IscDt.MaxValue = 90;
            IscDt.MaskInput = "nnn.n";
            IscDt.PromptChar = ' ';
            IscDt.Enabled = false;
            

            num_AOI_Bypassdiode.DataBindings.Add(new Binding("Value", ViewModel, ViewModel.FieldName(x => x.UocdT), true, DataSourceUpdateMode.OnPropertyChanged, String.Empty));
            IscDt.DataBindings.Add(new Binding("Value", ViewModel, ViewModel.FieldName(x => x.IscdT), true, DataSourceUpdateMode.OnPropertyChanged, String.Empty));
        }
    }

    #endregion Methoden

}
