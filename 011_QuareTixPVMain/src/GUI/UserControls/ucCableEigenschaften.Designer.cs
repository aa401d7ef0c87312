using System;

namespace QuareTix.PV.Main.GUI.UserControls
{
	public class ucCableEigenschaften : System.Windows.Forms.UserControl
	{
        ICablePageItem Uc;

		/// <summary> 
		/// Erforderliche Designervariable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Panel panelKabel;

        public System.Windows.Forms.ComboBox comboBoxKabelQuerschnitt;

        

        public Infragistics.Win.UltraWinEditors.UltraNumericEditor uNEKabelLänge;
		public System.Windows.Forms.Label labelKabelVerlust;
		public System.Windows.Forms.ComboBox comboBoxKabelMaterial;
		public System.Windows.Forms.Label labelKabellängeUnit;
        private System.Windows.Forms.Button btnZwRahmen;
        private System.Windows.Forms.ToolTip toolTip;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucCableEigenschaften));
            this.panelKabel = new System.Windows.Forms.Panel();
            this.uNEKabelLänge = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelKabellängeUnit = new System.Windows.Forms.Label();
            this.btnZwRahmen = new System.Windows.Forms.Button();
            this.comboBoxKabelQuerschnitt = new System.Windows.Forms.ComboBox();
            this.comboBoxKabelMaterial = new System.Windows.Forms.ComboBox();
            this.labelKabelVerlust = new System.Windows.Forms.Label();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.panelKabel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uNEKabelLänge)).BeginInit();
            this.SuspendLayout();
            // 
            // panelKabel
            // 
            this.panelKabel.Controls.Add(this.uNEKabelLänge);
            this.panelKabel.Controls.Add(this.labelKabellängeUnit);
            this.panelKabel.Controls.Add(this.btnZwRahmen);
            this.panelKabel.Controls.Add(this.comboBoxKabelQuerschnitt);
            this.panelKabel.Controls.Add(this.comboBoxKabelMaterial);
            this.panelKabel.Controls.Add(this.labelKabelVerlust);
            resources.ApplyResources(this.panelKabel, "panelKabel");
            this.panelKabel.Name = "panelKabel";
            // 
            // uNEKabelLänge
            // 
            this.uNEKabelLänge.AlwaysInEditMode = true;
            resources.ApplyResources(this.uNEKabelLänge, "uNEKabelLänge");
            this.uNEKabelLänge.BorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4Thick;
            this.uNEKabelLänge.MaskInput = "nnn.n";
            this.uNEKabelLänge.Name = "uNEKabelLänge";
            this.uNEKabelLänge.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.uNEKabelLänge.PromptChar = ' ';
            this.uNEKabelLänge.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uNEKabelLänge.Value = 100D;
            this.uNEKabelLänge.ValueChanged += new System.EventHandler(this.uNEKabelLänge_ValueChanged);
            // 
            // labelKabellängeUnit
            // 
            resources.ApplyResources(this.labelKabellängeUnit, "labelKabellängeUnit");
            this.labelKabellängeUnit.Name = "labelKabellängeUnit";
            // 
            // btnZwRahmen
            // 
            resources.ApplyResources(this.btnZwRahmen, "btnZwRahmen");
            this.btnZwRahmen.Name = "btnZwRahmen";
            this.toolTip.SetToolTip(this.btnZwRahmen, resources.GetString("btnZwRahmen.ToolTip"));
            this.btnZwRahmen.UseVisualStyleBackColor = true;
            this.btnZwRahmen.Click += new System.EventHandler(this.btnZwRahmen_Click);
            // 
            // comboBoxKabelQuerschnitt
            // 
            resources.ApplyResources(this.comboBoxKabelQuerschnitt, "comboBoxKabelQuerschnitt");
            this.comboBoxKabelQuerschnitt.Name = "comboBoxKabelQuerschnitt";
            this.comboBoxKabelQuerschnitt.DropDown += new System.EventHandler(this.comboBoxKabelQuerschnitt_DropDown);
            this.comboBoxKabelQuerschnitt.SelectedIndexChanged += new System.EventHandler(this.comboBoxKabelQuerschnitt_SelectedIndexChanged);
            // 
            // comboBoxKabelMaterial
            // 
            this.comboBoxKabelMaterial.FormattingEnabled = true;
            this.comboBoxKabelMaterial.Items.AddRange(new object[] {
            resources.GetString("comboBoxKabelMaterial.Items"),
            resources.GetString("comboBoxKabelMaterial.Items1")});
            resources.ApplyResources(this.comboBoxKabelMaterial, "comboBoxKabelMaterial");
            this.comboBoxKabelMaterial.Name = "comboBoxKabelMaterial";
            this.comboBoxKabelMaterial.SelectedIndexChanged += new System.EventHandler(this.comboBoxKabelMaterial_SelectedIndexChanged);
            // 
            // labelKabelVerlust
            // 
            resources.ApplyResources(this.labelKabelVerlust, "labelKabelVerlust");
            this.labelKabelVerlust.BackColor = System.Drawing.Color.Transparent;
            this.labelKabelVerlust.Name = "labelKabelVerlust";
            this.labelKabelVerlust.FontChanged += new System.EventHandler(this.labelKabelVerlust_FontChanged);
            // 
            // ucCableEigenschaften
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelKabel);
            this.Name = "ucCableEigenschaften";
            this.panelKabel.ResumeLayout(false);
            this.panelKabel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uNEKabelLänge)).EndInit();
            this.ResumeLayout(false);

        }


        #region Komponenten-Designer generierter Code

        public ucCableEigenschaften(ICablePageItem uc)
        { 
            components = null;

            this.Uc = uc;

            InitializeComponent();

            labelKabelVerlust.ForeColor = QuareTix.Common.Forms.GuiConfig.Instance.HeadersAndDiagram;
        }

		#endregion

        /// <summary>
        /// Schickt das Panel für die Einstellungen der Kabel zurecht.
        /// </summary>
        public bool GuiSchickMachen(int breite, int m, double[] gewichte)
        {

            // Positionen innerhalb des Panels
            int top1 = 7;
            int top2 = 11;
            int left1 = 0;

            int left2 = (int)(breite * gewichte[1]);
            int left3 = left2 + (int)(breite * gewichte[2]);


            Width = (int)((breite - m) * (1 - gewichte[0]));




            bool isCompletelyVerticalPanel = Width > 400;

            Height = isCompletelyVerticalPanel ? 36 : 80 + 2 * m; 
            panelKabel.Width = Width;
            panelKabel.Height = Height;


            btnZwRahmen.Height = comboBoxKabelQuerschnitt.Height + 2;

            uNEKabelLänge.Top = top1;
            labelKabellängeUnit.Top = top2;
            labelKabelVerlust.Top = top2;

            if (isCompletelyVerticalPanel)
            {
                // platziere alles nebeneinander

                uNEKabelLänge.Left = left1;
                btnZwRahmen.Left = left2 - 1;
                comboBoxKabelMaterial.Left = left3;
                uNEKabelLänge.Top = top1;
                labelKabellängeUnit.Top = top2;

                btnZwRahmen.Top = top1 - 1;
                comboBoxKabelQuerschnitt.Top = top1;
                comboBoxKabelMaterial.Top = top1;
                labelKabelVerlust.Top = top2;

                comboBoxKabelQuerschnitt.Width = 80;

            }
            else
            {
                // platziere alles untereinander
                uNEKabelLänge.Left = left2;
                btnZwRahmen.Left = left2 - 1;
                comboBoxKabelMaterial.Left = left2;

                btnZwRahmen.Top = uNEKabelLänge.Top + uNEKabelLänge.Height + m - 1;
                comboBoxKabelQuerschnitt.Top = btnZwRahmen.Top + 1;
                comboBoxKabelMaterial.Top = comboBoxKabelQuerschnitt.Top + comboBoxKabelQuerschnitt.Height + m;

                comboBoxKabelQuerschnitt.Width = 54;

            }

            labelKabellängeUnit.Left = uNEKabelLänge.Left + uNEKabelLänge.Width + m;
            comboBoxKabelQuerschnitt.Left = btnZwRahmen.Left + btnZwRahmen.Width + m - 1;
            labelKabelVerlust.Left = Width - labelKabelVerlust.Width;

            labelKabelVerlust.Visible = Enabled;                 


            return isCompletelyVerticalPanel;
        }


		#endregion

        private void uNEKabelLänge_ValueChanged(object sender, EventArgs e)
        {
            Uc.RedirectUserInput(sender);
        }

        private void comboBoxKabelQuerschnitt_SelectedIndexChanged(object sender, EventArgs e)
        {
            Uc.RedirectUserInput(sender);
        }

        private void comboBoxKabelMaterial_SelectedIndexChanged(object sender, EventArgs e)
        {
           Uc.RedirectUserInput(sender);
        }


        private void btnZwRahmen_Click(object sender, EventArgs e)
        {
            Uc.RedirectUserInput(sender);
        }

        private void labelKabelVerlust_FontChanged(object sender, EventArgs e)
        {
            System.Drawing.Font toZuSetzen = new System.Drawing.Font(QuareTix.Common.Forms.GuiConfig.Instance.AlsavexFont.Name, 7);
            if (!labelKabelVerlust.Font.Equals(toZuSetzen))
            {
                labelKabelVerlust.Font = toZuSetzen;
            }
        }

        private void comboBoxKabelQuerschnitt_DropDown(object sender, EventArgs e)
        {
            if (comboBoxKabelQuerschnitt.DropDownWidth != 10)
            {
                comboBoxKabelQuerschnitt.DropDownWidth = 10; // technisch geschickt, aber nicht sehr schön !!! Info: Wert darf nicht größer als comboBoxKabelQuerschnitt.Width sein
            }
        }



    }
}
