namespace QuareTix.PV.Main.GUI
{
    partial class ucRegionalSettings
    {
        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung. 
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucRegionalSettings));
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.comboBox1 = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.unitBox = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.countryBox = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.textBox1 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.meteoSynBtn = new System.Windows.Forms.Button();
            this.label18 = new System.Windows.Forms.Label();
            this.label20 = new System.Windows.Forms.Label();
            this.projectTemplateText = new System.Windows.Forms.RichTextBox();
            this._projectTypeBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this._systemTypeBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this._projectNewConfigBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.tableLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.textBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._projectTypeBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._systemTypeBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._projectNewConfigBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.comboBox1, 2, 7);
            this.tableLayoutPanel1.Controls.Add(this.label6, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.unitBox, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.label3, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.label5, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.countryBox, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.label7, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.textBox1, 2, 5);
            this.tableLayoutPanel1.Controls.Add(this.meteoSynBtn, 3, 5);
            this.tableLayoutPanel1.Controls.Add(this.label18, 1, 9);
            this.tableLayoutPanel1.Controls.Add(this.label20, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.projectTemplateText, 2, 8);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // comboBox1
            // 
            resources.ApplyResources(this.comboBox1, "RegionalTemplate");
            this.tableLayoutPanel1.SetColumnSpan(this.comboBox1, 2);
            this.comboBox1.DisplayMember = "Eh5zzuXGnO";
            this.comboBox1.FormattingEnabled = true;
            this.comboBox1.Name = "comboBox1";
            this.comboBox1.ValueMember = "LocalizedTitel";
            this.comboBox1.SelectedIndexChanged += new System.EventHandler(this.comboBox1_SelectedIndexChanged);
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // unitBox
            // 
            resources.ApplyResources(this.unitBox, "unitBox");
            this.tableLayoutPanel1.SetColumnSpan(this.unitBox, 2);
            this.unitBox.DisplayMember = "xJQzYurhqW";
            this.unitBox.FormattingEnabled = true;
            this.unitBox.Name = "unitBox";
            this.unitBox.ValueMember = "xJQzYurhqW";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.tableLayoutPanel1.SetColumnSpan(this.label3, 3);
            this.label3.Name = "label3";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // countryBox
            // 
            resources.ApplyResources(this.countryBox, "countryBox");
            this.tableLayoutPanel1.SetColumnSpan(this.countryBox, 2);
            this.countryBox.DisplayMember = "ar2zmBh0aH";
            this.countryBox.FormattingEnabled = true;
            this.countryBox.Name = "countryBox";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // textBox1
            // 
            resources.ApplyResources(this.textBox1, "textBox1");
            this.textBox1.Name = "textBox1";
            this.textBox1.ReadOnly = true;
            this.textBox1.TabStop = false;
            this.textBox1.Tag = "";
            // 
            // meteoSynBtn
            // 
            resources.ApplyResources(this.meteoSynBtn, "meteoSynBtn");
            this.meteoSynBtn.Name = "meteoSynBtn";
            this.meteoSynBtn.UseVisualStyleBackColor = true;
            this.meteoSynBtn.Click += new System.EventHandler(this.meteoSynBtn_Click);
            // 
            // label18
            // 
            resources.ApplyResources(this.label18, "label18");
            this.tableLayoutPanel1.SetColumnSpan(this.label18, 3);
            this.label18.Name = "label18";
            // 
            // label20
            // 
            resources.ApplyResources(this.label20, "label20");
            this.label20.Name = "label20";
            // 
            // projectTemplateText
            // 
            this.projectTemplateText.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.tableLayoutPanel1.SetColumnSpan(this.projectTemplateText, 2);
            resources.ApplyResources(this.projectTemplateText, "projectTemplateText");
            this.projectTemplateText.Name = "projectTemplateText";
            this.projectTemplateText.ReadOnly = true;
            this.projectTemplateText.TabStop = false;
            // 
            // _projectTypeBindingSource
            // 
            this._projectTypeBindingSource.DataSource = typeof(QuareTix.PV.Main.Project.ProjectType);
            // 
            // _systemTypeBindingSource
            // 
            this._systemTypeBindingSource.DataSource = typeof(QuareTix.PV.Main.Project.SystemType);
            // 
            // _projectNewConfigBindingSource
            // 
            this._projectNewConfigBindingSource.DataSource = typeof(QuareTix.PV.Main.ProgramConfiguration.IniObj.ProjectNewConfig);
            // 
            // ucRegionalSettings
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "RegionalSettings";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.textBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._projectTypeBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._systemTypeBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._projectNewConfigBindingSource)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Label label20;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.ComboBox countryBox;
        private System.Windows.Forms.ComboBox unitBox;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Button meteoSynBtn;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor textBox1;
        private System.Windows.Forms.BindingSource _systemTypeBindingSource;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.BindingSource _projectTypeBindingSource;
        private System.Windows.Forms.ComboBox comboBox1;
        private System.Windows.Forms.RichTextBox projectTemplateText;
        private System.Windows.Forms.BindingSource _projectNewConfigBindingSource;
    }
}
