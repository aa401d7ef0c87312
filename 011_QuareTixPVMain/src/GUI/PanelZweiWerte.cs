/*
 * A UserControl that shows two labelled numeric inputs, each with a caption and a unit label. All
 * its properties read and write the child labels and editors directly, so the panel keeps no state
 * of its own. Copy builds a new panel carrying over captions, units, limits and values. Both
 * editors take signed doubles with up to five integer digits and two decimals.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.GUI;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Zusammenfassung für PanelZweiWerte.
    /// </summary>
    public class PanelZweiWerte : UserControl
    {
        private Label labelText1;
        private Label labelUnit1;
        private Label labelText2;
        private Label labelUnit2;
        private Panel panel;
        private UltraNumericEditor numericEditor1;
        private UltraNumericEditor numericEditor2;
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private IContainer components;

        public PanelZweiWerte()
        {
            components = null;

            //
            // Erforderlich für die Windows Form-Designerunterstützung
            //
            InitializeComponent();

            // Runs after InitializeComponent so the child controls it is given already exist.
            GuiConfig.Instance.ConfigureControls(this);
        }

        public Boolean IsEnabled
        {
            // Write-only; it sets both editors, while SecondEditIsEnabled changes only the second,
            // so whichever is set last wins for that editor.
            set
            {
                numericEditor1.Enabled = value;
                numericEditor2.Enabled = value;
            }
        }

        public double Max1
        {
            get { return Convert.ToDouble(numericEditor1.MaxValue); }
            set { numericEditor1.MaxValue = value; }
        }

        public double Max2
        {
            get { return Convert.ToDouble(numericEditor2.MaxValue); }
            set { numericEditor2.MaxValue = value; }
        }

        public double Min1
        {
            get { return Convert.ToDouble(numericEditor1.MinValue); }
            set { numericEditor1.MinValue = value; }
        }

        public double Min2
        {
            get { return Convert.ToDouble(numericEditor2.MinValue); }
            set { numericEditor2.MinValue = value; }
        }

        public Boolean SecondEditIsEnabled
        {
            get { return numericEditor2.Enabled; }
            set { numericEditor2.Enabled = value; }
        }

        public String Text1
        {
            get { return labelText1.Text; }
            set { this.labelText1.Text = value; }
        }

        public String Text2
        {
            get { return labelText2.Text; }
            set { this.labelText2.Text = value; }
        }

        public String Unit1
        {
            get { return labelUnit1.Text; }
            set { this.labelUnit1.Text = value; }
        }

        public String Unit2
        {
            get { return labelUnit2.Text; }
            set { this.labelUnit2.Text = value; }
        }

        public double Value1
        {
            get { return Convert.ToDouble(numericEditor1.Value); }
            set { numericEditor1.Value = value; }
        }

        public double Value2
        {
            get { return Convert.ToDouble(numericEditor2.Value); }
            set { numericEditor2.Value = value; }
        }

        public PanelZweiWerte Copy()
        {
            // Each Min and Max is assigned before its Value, so the value is set against the
            // copied range rather than the new editor's defaults; the enabled states are not
            // copied.
            PanelZweiWerte cloned = new PanelZweiWerte
            {
                Text1 = Text1,
                Min1 = Min1,
                Max1 = Max1,
                Value1 = Value1,
                Unit1 = Unit1,
                Text2 = Text2,
                Min2 = Min2,
                Max2 = Max2,
                Value2 = Value2,
                Unit2 = Unit2
            };

            return cloned;
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PanelZweiWerte));
            this.panel = new System.Windows.Forms.Panel();
            this.numericEditor2 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numericEditor1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelUnit2 = new System.Windows.Forms.Label();
            this.labelText2 = new System.Windows.Forms.Label();
            this.labelUnit1 = new System.Windows.Forms.Label();
            this.labelText1 = new System.Windows.Forms.Label();
            this.panel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor1)).BeginInit();
            this.SuspendLayout();
            // 
            // panel
            // 
            this.panel.Controls.Add(this.numericEditor2);
            this.panel.Controls.Add(this.numericEditor1);
            this.panel.Controls.Add(this.labelUnit2);
            this.panel.Controls.Add(this.labelText2);
            this.panel.Controls.Add(this.labelUnit1);
            this.panel.Controls.Add(this.labelText1);
            resources.ApplyResources(this.panel, "panel");
            this.panel.Name = "panel";
            // 
            // numericEditor2
            // 
            this.numericEditor2.AlwaysInEditMode = true;
            resources.ApplyResources(this.numericEditor2, "numericEditor2");
            this.numericEditor2.BorderStyle = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.numericEditor2.MaskInput = "-nnnnn.nn";
            this.numericEditor2.Name = "numericEditor2";
            this.numericEditor2.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.numericEditor2.PromptChar = ' ';
            this.numericEditor2.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            // 
            // numericEditor1
            // 
            this.numericEditor1.AlwaysInEditMode = true;
            resources.ApplyResources(this.numericEditor1, "numericEditor1");
            this.numericEditor1.BorderStyle = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.numericEditor1.MaskInput = "-nnnnn.nn";
            this.numericEditor1.Name = "numericEditor1";
            this.numericEditor1.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.numericEditor1.PromptChar = ' ';
            this.numericEditor1.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            // 
            // labelUnit2
            // 
            resources.ApplyResources(this.labelUnit2, "labelUnit2");
            this.labelUnit2.Name = "labelUnit2";
            // 
            // labelText2
            // 
            resources.ApplyResources(this.labelText2, "labelText2");
            this.labelText2.Name = "labelText2";
            // 
            // labelUnit1
            // 
            resources.ApplyResources(this.labelUnit1, "labelUnit1");
            this.labelUnit1.Name = "labelUnit1";
            // 
            // labelText1
            // 
            resources.ApplyResources(this.labelText1, "labelText1");
            this.labelText1.Name = "labelText1";
            // 
            // PanelZweiWerte
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel);
            this.Name = "PanelZweiWerte";
            this.panel.ResumeLayout(false);
            this.panel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
