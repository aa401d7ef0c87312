namespace QuareTix.PV.Main.GUI
{
    partial class FormDemandTariff
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormDemandTariff));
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
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.label1 = new System.Windows.Forms.Label();
            this.button1 = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.pictureBox2 = new System.Windows.Forms.PictureBox();
            this.pictureBox3 = new System.Windows.Forms.PictureBox();
            this.pictureBox4 = new System.Windows.Forms.PictureBox();
            this.pictureBox5 = new System.Windows.Forms.PictureBox();
            this.pictureBox6 = new System.Windows.Forms.PictureBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.tableLayoutPanel_main = new System.Windows.Forms.TableLayoutPanel();
            this.panel_buttons = new System.Windows.Forms.Panel();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.btn_help = new System.Windows.Forms.Button();
            this.btn_cancel = new System.Windows.Forms.Button();
            this.btn_Save = new System.Windows.Forms.Button();
            this.grd_content = new System.Windows.Forms.TableLayoutPanel();
            this.txt_UpdatedAt = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.cb_valid_until_further_notice = new System.Windows.Forms.CheckBox();
            this.label_country = new Infragistics.Win.Misc.UltraLabel();
            this.label_technology = new Infragistics.Win.Misc.UltraLabel();
            this.txt_City = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.cbo_Countryname = new System.Windows.Forms.ComboBox();
            this.cbo_Statename = new System.Windows.Forms.ComboBox();
            this.label_city = new Infragistics.Win.Misc.UltraLabel();
            this.label_utility_company = new Infragistics.Win.Misc.UltraLabel();
            this.label_name = new Infragistics.Win.Misc.UltraLabel();
            this.label_type_of_costumer = new Infragistics.Win.Misc.UltraLabel();
            this.panel_type_of_costumer = new System.Windows.Forms.Panel();
            this.rbn_cost_business_costumer = new System.Windows.Forms.RadioButton();
            this.rbn_cost_private_costumer = new System.Windows.Forms.RadioButton();
            this.txt_Name = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.cbo_utility_company = new System.Windows.Forms.ComboBox();
            this.label_basic_tariff = new Infragistics.Win.Misc.UltraLabel();
            this.label_power_tariff = new Infragistics.Win.Misc.UltraLabel();
            this.panel_basic_tariff = new System.Windows.Forms.Panel();
            this.label_costs_base = new Infragistics.Win.Misc.UltraLabel();
            this.uNE_basic_tariff = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.panel_power_tariff = new System.Windows.Forms.Panel();
            this.label_costs_power = new Infragistics.Win.Misc.UltraLabel();
            this.uNE_power_tariff = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.panel_demand_tariff = new System.Windows.Forms.Panel();
            this.label_costs_demand = new Infragistics.Win.Misc.UltraLabel();
            this.uNE_demand_tariff = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.btn_edit_RecTechnology = new System.Windows.Forms.Button();
            this.btn_edit_UtilityCompany = new System.Windows.Forms.Button();
            this.label_demand_tariff = new Infragistics.Win.Misc.UltraLabel();
            this.label_UpdatedAt = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox6)).BeginInit();
            this.tableLayoutPanel_main.SuspendLayout();
            this.panel_buttons.SuspendLayout();
            this.grd_content.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txt_UpdatedAt)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txt_City)).BeginInit();
            this.panel_type_of_costumer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txt_Name)).BeginInit();
            this.panel_basic_tariff.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uNE_basic_tariff)).BeginInit();
            this.panel_power_tariff.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uNE_power_tariff)).BeginInit();
            this.panel_demand_tariff.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uNE_demand_tariff)).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // button1
            // 
            resources.ApplyResources(this.button1, "button1");
            this.button1.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.button1.Name = "button1";
            this.button1.UseVisualStyleBackColor = true;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.tableLayoutPanel2);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.pictureBox1, 2, 4);
            this.tableLayoutPanel2.Controls.Add(this.pictureBox2, 2, 5);
            this.tableLayoutPanel2.Controls.Add(this.pictureBox3, 2, 6);
            this.tableLayoutPanel2.Controls.Add(this.pictureBox4, 2, 7);
            this.tableLayoutPanel2.Controls.Add(this.pictureBox5, 2, 2);
            this.tableLayoutPanel2.Controls.Add(this.pictureBox6, 2, 3);
            this.tableLayoutPanel2.Controls.Add(this.label2, 1, 1);
            this.tableLayoutPanel2.Controls.Add(this.label3, 1, 2);
            this.tableLayoutPanel2.Controls.Add(this.label4, 1, 3);
            this.tableLayoutPanel2.Controls.Add(this.label5, 1, 4);
            this.tableLayoutPanel2.Controls.Add(this.label6, 1, 5);
            this.tableLayoutPanel2.Controls.Add(this.label7, 1, 6);
            this.tableLayoutPanel2.Controls.Add(this.label8, 1, 7);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // pictureBox1
            // 
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            // 
            // pictureBox2
            // 
            resources.ApplyResources(this.pictureBox2, "pictureBox2");
            this.pictureBox2.Name = "pictureBox2";
            this.pictureBox2.TabStop = false;
            // 
            // pictureBox3
            // 
            resources.ApplyResources(this.pictureBox3, "pictureBox3");
            this.pictureBox3.Name = "pictureBox3";
            this.pictureBox3.TabStop = false;
            // 
            // pictureBox4
            // 
            resources.ApplyResources(this.pictureBox4, "pictureBox4");
            this.pictureBox4.Name = "pictureBox4";
            this.pictureBox4.TabStop = false;
            // 
            // pictureBox5
            // 
            resources.ApplyResources(this.pictureBox5, "pictureBox5");
            this.pictureBox5.Name = "pictureBox5";
            this.pictureBox5.TabStop = false;
            // 
            // pictureBox6
            // 
            resources.ApplyResources(this.pictureBox6, "pictureBox6");
            this.pictureBox6.Name = "pictureBox6";
            this.pictureBox6.TabStop = false;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.tableLayoutPanel2.SetColumnSpan(this.label2, 2);
            this.label2.Name = "label2";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // tableLayoutPanel_main
            // 
            this.tableLayoutPanel_main.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tableLayoutPanel_main, "tableLayoutPanel_main");
            this.tableLayoutPanel_main.Controls.Add(this.panel_buttons, 0, 1);
            this.tableLayoutPanel_main.Controls.Add(this.grd_content, 0, 0);
            this.tableLayoutPanel_main.Name = "tableLayoutPanel_main";
            // 
            // panel_buttons
            // 
            this.panel_buttons.Controls.Add(this.ultraLabel1);
            this.panel_buttons.Controls.Add(this.btn_help);
            this.panel_buttons.Controls.Add(this.btn_cancel);
            this.panel_buttons.Controls.Add(this.btn_Save);
            resources.ApplyResources(this.panel_buttons, "panel_buttons");
            this.panel_buttons.Name = "panel_buttons";
            // 
            // ultraLabel1
            // 
            resources.ApplyResources(this.ultraLabel1, "ultraLabel1");
            this.ultraLabel1.Name = "ultraLabel1";
            // 
            // btn_help
            // 
            resources.ApplyResources(this.btn_help, "btn_help");
            this.btn_help.Image = Images.help;
            this.btn_help.Name = "btn_help";
            this.btn_help.UseVisualStyleBackColor = true;
            this.btn_help.Click += new System.EventHandler(this.btn_help_Click);
            // 
            // btn_cancel
            // 
            resources.ApplyResources(this.btn_cancel, "btn_cancel");
            this.btn_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btn_cancel.Name = "btn_cancel";
            this.btn_cancel.UseVisualStyleBackColor = true;
            // 
            // btn_Save
            // 
            resources.ApplyResources(this.btn_Save, "btn_Save");
            this.btn_Save.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btn_Save.Name = "btn_Save";
            this.btn_Save.UseVisualStyleBackColor = true;
            this.btn_Save.Click += new System.EventHandler(this.btn_Save_Click);
            // 
            // grd_content
            // 
            resources.ApplyResources(this.grd_content, "grd_content");
            this.grd_content.Controls.Add(this.txt_UpdatedAt, 2, 12);
            this.grd_content.Controls.Add(this.cb_valid_until_further_notice, 2, 11);
            this.grd_content.Controls.Add(this.label_country, 1, 1);
            this.grd_content.Controls.Add(this.label_technology, 1, 2);
            this.grd_content.Controls.Add(this.txt_City, 2, 3);
            this.grd_content.Controls.Add(this.cbo_Countryname, 2, 1);
            this.grd_content.Controls.Add(this.cbo_Statename, 2, 2);
            this.grd_content.Controls.Add(this.label_city, 1, 3);
            this.grd_content.Controls.Add(this.label_utility_company, 1, 4);
            this.grd_content.Controls.Add(this.label_name, 1, 5);
            this.grd_content.Controls.Add(this.label_type_of_costumer, 1, 6);
            this.grd_content.Controls.Add(this.panel_type_of_costumer, 2, 6);
            this.grd_content.Controls.Add(this.txt_Name, 2, 5);
            this.grd_content.Controls.Add(this.cbo_utility_company, 2, 4);
            this.grd_content.Controls.Add(this.label_basic_tariff, 1, 7);
            this.grd_content.Controls.Add(this.label_power_tariff, 1, 8);
            this.grd_content.Controls.Add(this.panel_basic_tariff, 2, 7);
            this.grd_content.Controls.Add(this.panel_power_tariff, 2, 8);
            this.grd_content.Controls.Add(this.panel_demand_tariff, 2, 9);
            this.grd_content.Controls.Add(this.btn_edit_RecTechnology, 3, 2);
            this.grd_content.Controls.Add(this.btn_edit_UtilityCompany, 3, 4);
            this.grd_content.Controls.Add(this.label_demand_tariff, 1, 9);
            this.grd_content.Controls.Add(this.label_UpdatedAt, 1, 12);
            this.grd_content.Name = "grd_content";
            // 
            // txt_UpdatedAt
            // 
            resources.ApplyResources(this.txt_UpdatedAt, "txt_UpdatedAt");
            this.txt_UpdatedAt.MaxLength = 255;
            this.txt_UpdatedAt.Name = "txt_UpdatedAt";
            this.txt_UpdatedAt.ReadOnly = true;
            // 
            // cb_valid_until_further_notice
            // 
            resources.ApplyResources(this.cb_valid_until_further_notice, "cb_valid_until_further_notice");
            this.cb_valid_until_further_notice.Name = "cb_valid_until_further_notice";
            this.cb_valid_until_further_notice.UseVisualStyleBackColor = true;
            // 
            // label_country
            // 
            resources.ApplyResources(appearance1, "appearance1");
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            appearance1.ForceApplyResources = "FontData|";
            this.label_country.Appearance = appearance1;
            resources.ApplyResources(this.label_country, "label_country");
            this.label_country.Name = "label_country";
            // 
            // label_technology
            // 
            resources.ApplyResources(appearance2, "appearance2");
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            appearance2.ForceApplyResources = "FontData|";
            this.label_technology.Appearance = appearance2;
            resources.ApplyResources(this.label_technology, "label_technology");
            this.label_technology.Name = "label_technology";
            // 
            // txt_City
            // 
            resources.ApplyResources(this.txt_City, "txt_City");
            this.txt_City.MaxLength = 255;
            this.txt_City.Name = "txt_City";
            // 
            // cbo_Countryname
            // 
            resources.ApplyResources(this.cbo_Countryname, "cbo_Countryname");
            this.cbo_Countryname.FormattingEnabled = true;
            this.cbo_Countryname.Name = "cbo_Countryname";
            this.cbo_Countryname.SelectedIndexChanged += new System.EventHandler(this.cbo_Country_TextUpdate);
            // 
            // cbo_Statename
            // 
            resources.ApplyResources(this.cbo_Statename, "cbo_Statename");
            this.cbo_Statename.FormattingEnabled = true;
            this.cbo_Statename.Name = "cbo_Statename";
            // 
            // label_city
            // 
            resources.ApplyResources(appearance3, "appearance3");
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            appearance3.ForceApplyResources = "FontData|";
            this.label_city.Appearance = appearance3;
            resources.ApplyResources(this.label_city, "label_city");
            this.label_city.Name = "label_city";
            // 
            // label_utility_company
            // 
            resources.ApplyResources(appearance4, "appearance4");
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            appearance4.ForceApplyResources = "FontData|";
            this.label_utility_company.Appearance = appearance4;
            resources.ApplyResources(this.label_utility_company, "label_utility_company");
            this.label_utility_company.Name = "label_utility_company";
            // 
            // label_name
            // 
            resources.ApplyResources(appearance5, "appearance5");
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            appearance5.ForceApplyResources = "FontData|";
            this.label_name.Appearance = appearance5;
            resources.ApplyResources(this.label_name, "label_name");
            this.label_name.Name = "label_name";
            // 
            // label_type_of_costumer
            // 
            resources.ApplyResources(appearance6, "appearance6");
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            appearance6.ForceApplyResources = "FontData|";
            this.label_type_of_costumer.Appearance = appearance6;
            resources.ApplyResources(this.label_type_of_costumer, "label_type_of_costumer");
            this.label_type_of_costumer.Name = "label_type_of_costumer";
            // 
            // panel_type_of_costumer
            // 
            this.panel_type_of_costumer.Controls.Add(this.rbn_cost_business_costumer);
            this.panel_type_of_costumer.Controls.Add(this.rbn_cost_private_costumer);
            resources.ApplyResources(this.panel_type_of_costumer, "panel_type_of_costumer");
            this.panel_type_of_costumer.Name = "panel_type_of_costumer";
            // 
            // rbn_cost_business_costumer
            // 
            resources.ApplyResources(this.rbn_cost_business_costumer, "rbn_cost_business_costumer");
            this.rbn_cost_business_costumer.Name = "rbn_cost_business_costumer";
            this.rbn_cost_business_costumer.TabStop = true;
            this.rbn_cost_business_costumer.UseVisualStyleBackColor = true;
            // 
            // rbn_cost_private_costumer
            // 
            resources.ApplyResources(this.rbn_cost_private_costumer, "rbn_cost_private_costumer");
            this.rbn_cost_private_costumer.Name = "rbn_cost_private_costumer";
            this.rbn_cost_private_costumer.TabStop = true;
            this.rbn_cost_private_costumer.UseVisualStyleBackColor = true;
            // 
            // txt_Name
            // 
            resources.ApplyResources(this.txt_Name, "txt_Name");
            this.txt_Name.MaxLength = 255;
            this.txt_Name.Name = "txt_Name";
            // 
            // cbo_utility_company
            // 
            resources.ApplyResources(this.cbo_utility_company, "cbo_utility_company");
            this.cbo_utility_company.FormattingEnabled = true;
            this.cbo_utility_company.Name = "cbo_utility_company";
            // 
            // label_basic_tariff
            // 
            resources.ApplyResources(appearance7, "appearance7");
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            appearance7.ForceApplyResources = "FontData|";
            this.label_basic_tariff.Appearance = appearance7;
            resources.ApplyResources(this.label_basic_tariff, "label_basic_tariff");
            this.label_basic_tariff.Name = "label_basic_tariff";
            // 
            // label_power_tariff
            // 
            resources.ApplyResources(appearance8, "appearance8");
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            appearance8.ForceApplyResources = "FontData|";
            this.label_power_tariff.Appearance = appearance8;
            resources.ApplyResources(this.label_power_tariff, "label_power_tariff");
            this.label_power_tariff.Name = "label_power_tariff";
            // 
            // panel_basic_tariff
            // 
            this.panel_basic_tariff.Controls.Add(this.label_costs_base);
            this.panel_basic_tariff.Controls.Add(this.uNE_basic_tariff);
            resources.ApplyResources(this.panel_basic_tariff, "panel_basic_tariff");
            this.panel_basic_tariff.Name = "panel_basic_tariff";
            // 
            // label_costs_base
            // 
            resources.ApplyResources(appearance9, "appearance9");
            resources.ApplyResources(appearance9.FontData, "appearance9.FontData");
            appearance9.ForceApplyResources = "FontData|";
            this.label_costs_base.Appearance = appearance9;
            resources.ApplyResources(this.label_costs_base, "label_costs_base");
            this.label_costs_base.Name = "label_costs_base";
            // 
            // uNE_basic_tariff
            // 
            resources.ApplyResources(this.uNE_basic_tariff, "uNE_basic_tariff");
            this.uNE_basic_tariff.MaskInput = "{double:9.2}";
            this.uNE_basic_tariff.MinValue = 0;
            this.uNE_basic_tariff.Name = "uNE_basic_tariff";
            this.uNE_basic_tariff.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            // 
            // panel_power_tariff
            // 
            this.panel_power_tariff.Controls.Add(this.label_costs_power);
            this.panel_power_tariff.Controls.Add(this.uNE_power_tariff);
            resources.ApplyResources(this.panel_power_tariff, "panel_power_tariff");
            this.panel_power_tariff.Name = "panel_power_tariff";
            // 
            // label_costs_power
            // 
            resources.ApplyResources(appearance10, "appearance10");
            resources.ApplyResources(appearance10.FontData, "appearance10.FontData");
            appearance10.ForceApplyResources = "FontData|";
            this.label_costs_power.Appearance = appearance10;
            resources.ApplyResources(this.label_costs_power, "label_costs_power");
            this.label_costs_power.Name = "label_costs_power";
            // 
            // uNE_power_tariff
            // 
            resources.ApplyResources(this.uNE_power_tariff, "uNE_power_tariff");
            this.uNE_power_tariff.MaskInput = "{double:9.2}";
            this.uNE_power_tariff.MinValue = 0;
            this.uNE_power_tariff.Name = "uNE_power_tariff";
            this.uNE_power_tariff.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            // 
            // panel_demand_tariff
            // 
            resources.ApplyResources(this.panel_demand_tariff, "panel_demand_tariff");
            this.panel_demand_tariff.Controls.Add(this.label_costs_demand);
            this.panel_demand_tariff.Controls.Add(this.uNE_demand_tariff);
            this.panel_demand_tariff.Name = "panel_demand_tariff";
            // 
            // label_costs_demand
            // 
            resources.ApplyResources(appearance11, "appearance11");
            resources.ApplyResources(appearance11.FontData, "appearance11.FontData");
            appearance11.ForceApplyResources = "FontData|";
            this.label_costs_demand.Appearance = appearance11;
            resources.ApplyResources(this.label_costs_demand, "label_costs_demand");
            this.label_costs_demand.Name = "label_costs_demand";
            // 
            // uNE_demand_tariff
            // 
            resources.ApplyResources(this.uNE_demand_tariff, "uNE_demand_tariff");
            this.uNE_demand_tariff.MaskInput = "{double:9.2}";
            this.uNE_demand_tariff.MinValue = 0;
            this.uNE_demand_tariff.Name = "uNE_demand_tariff";
            this.uNE_demand_tariff.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            // 
            // btn_edit_RecTechnology
            // 
            resources.ApplyResources(this.btn_edit_RecTechnology, "btn_edit_RecTechnology");
            this.btn_edit_RecTechnology.Image = Images.bearbeiten;
            this.btn_edit_RecTechnology.Name = "btn_edit_RecTechnology";
            this.btn_edit_RecTechnology.UseVisualStyleBackColor = true;
            // 
            // btn_edit_UtilityCompany
            // 
            resources.ApplyResources(this.btn_edit_UtilityCompany, "btn_edit_UtilityCompany");
            this.btn_edit_UtilityCompany.Image = Images.bearbeiten;
            this.btn_edit_UtilityCompany.Name = "btn_edit_UtilityCompany";
            this.btn_edit_UtilityCompany.UseVisualStyleBackColor = true;
            this.btn_edit_UtilityCompany.Click += new System.EventHandler(this.btn_edit_RecTechnology_Click);
            // 
            // label_demand_tariff
            // 
            resources.ApplyResources(appearance12, "appearance12");
            resources.ApplyResources(appearance12.FontData, "appearance12.FontData");
            appearance12.ForceApplyResources = "FontData|";
            this.label_demand_tariff.Appearance = appearance12;
            resources.ApplyResources(this.label_demand_tariff, "label_demand_tariff");
            this.label_demand_tariff.Name = "label_demand_tariff";
            // 
            // label_UpdatedAt
            // 
            resources.ApplyResources(this.label_UpdatedAt, "label_UpdatedAt");
            this.label_UpdatedAt.Name = "label_UpdatedAt";
            // 
            // FormDemandTariff
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel_main);
            this.Name = "FormDemandTariff";
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.FormElectricalTariffs_HelpRequested);
            this.panel1.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox6)).EndInit();
            this.tableLayoutPanel_main.ResumeLayout(false);
            this.panel_buttons.ResumeLayout(false);
            this.grd_content.ResumeLayout(false);
            this.grd_content.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txt_UpdatedAt)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txt_City)).EndInit();
            this.panel_type_of_costumer.ResumeLayout(false);
            this.panel_type_of_costumer.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txt_Name)).EndInit();
            this.panel_basic_tariff.ResumeLayout(false);
            this.panel_basic_tariff.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uNE_basic_tariff)).EndInit();
            this.panel_power_tariff.ResumeLayout(false);
            this.panel_power_tariff.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uNE_power_tariff)).EndInit();
            this.panel_demand_tariff.ResumeLayout(false);
            this.panel_demand_tariff.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uNE_demand_tariff)).EndInit();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.PictureBox pictureBox2;
        private System.Windows.Forms.PictureBox pictureBox3;
        private System.Windows.Forms.PictureBox pictureBox4;
        private System.Windows.Forms.PictureBox pictureBox5;
        private System.Windows.Forms.PictureBox pictureBox6;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel_main;
        private System.Windows.Forms.Panel panel_buttons;
        private System.Windows.Forms.Button btn_cancel;
        private System.Windows.Forms.Button btn_Save;
        private System.Windows.Forms.TableLayoutPanel grd_content;
        private Infragistics.Win.Misc.UltraLabel label_country;
        private Infragistics.Win.Misc.UltraLabel label_technology;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor uNE_basic_tariff;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txt_City;
        private System.Windows.Forms.Panel panel_type_of_costumer;
        private System.Windows.Forms.RadioButton rbn_cost_business_costumer;
        private System.Windows.Forms.RadioButton rbn_cost_private_costumer;
        private System.Windows.Forms.ComboBox cbo_Countryname;
        private System.Windows.Forms.ComboBox cbo_Statename;
        private Infragistics.Win.Misc.UltraLabel label_city;
        private Infragistics.Win.Misc.UltraLabel label_utility_company;
        private Infragistics.Win.Misc.UltraLabel label_name;
        private Infragistics.Win.Misc.UltraLabel label_type_of_costumer;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txt_Name;
        private System.Windows.Forms.ComboBox cbo_utility_company;
        private Infragistics.Win.Misc.UltraLabel label_basic_tariff;
        private Infragistics.Win.Misc.UltraLabel label_power_tariff;
        private Infragistics.Win.Misc.UltraLabel label_demand_tariff;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor uNE_power_tariff;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor uNE_demand_tariff;
        private System.Windows.Forms.Panel panel_basic_tariff;
        private Infragistics.Win.Misc.UltraLabel label_costs_base;
        private System.Windows.Forms.Panel panel_power_tariff;
        private Infragistics.Win.Misc.UltraLabel label_costs_power;
        private System.Windows.Forms.Panel panel_demand_tariff;
        private Infragistics.Win.Misc.UltraLabel label_costs_demand;
        private System.Windows.Forms.Button btn_help;
        private System.Windows.Forms.Button btn_edit_RecTechnology;
        private System.Windows.Forms.Button btn_edit_UtilityCompany;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private System.Windows.Forms.CheckBox cb_valid_until_further_notice;
        private System.Windows.Forms.Label label_UpdatedAt;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txt_UpdatedAt;
    }
}
