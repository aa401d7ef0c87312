/*
 * A small form holding two AlsavexNumericEditor fields of type double, so their CustomMinimum and
 * CustomMaximum limits can be tried out.
 */
namespace QuareTix.PV.Main.GUI 
{
    using Infragistics.Win.UltraWinEditors;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    
    public class TestAlsavexNumericEditor : Form
    {
        private IContainer components;
        private AlsavexNumericEditor numericEditorFirst;
        private AlsavexNumericEditor numericEditorSecond;
        
        public TestAlsavexNumericEditor()
        {
            this.components = null;
            this.InitializeComponent();
            // These limits replace the zeros set in InitializeComponent: the first field takes -1
            // to 10, the second 0 to 5000.
            this.numericEditorFirst.CustomMaximum = 10.0;
            this.numericEditorFirst.CustomMinimum = -1.0;
            this.numericEditorSecond.CustomMaximum = 5000.0;
            this.numericEditorSecond.CustomMinimum = 0.0;
        }
        
        protected override void Dispose(bool disposing)
        {
            if ((disposing && (this.components != null)))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        
        private void InitializeComponent()
        {
            this.numericEditorSecond = new AlsavexNumericEditor();
            this.numericEditorFirst = new AlsavexNumericEditor();
            ((ISupportInitialize)(this.numericEditorSecond)).BeginInit();
            ((ISupportInitialize)(this.numericEditorFirst)).BeginInit();
            this.SuspendLayout();
            this.numericEditorSecond.CustomMaximum = 0.0;
            this.numericEditorSecond.CustomMinimum = 0.0;
            ((Control)(this.numericEditorSecond)).Location = new Point(0x77, 0x58);
            this.numericEditorSecond.MaskInput = HiddenStrings.HiddenStringTable.Get(234546);
            this.numericEditorSecond.Name = HiddenStrings.HiddenStringTable.Get(234576);
            this.numericEditorSecond.NumericType = NumericType.Double;
            this.numericEditorSecond.PromptChar = ' ';
            ((Control)(this.numericEditorSecond)).Size = new Size(100, 0x15);
            ((Control)(this.numericEditorSecond)).TabIndex = 1;
            this.numericEditorFirst.CustomMaximum = 0.0;
            this.numericEditorFirst.CustomMinimum = 0.0;
            ((Control)(this.numericEditorFirst)).Location = new Point(0x77, 0x22);
            this.numericEditorFirst.MaskInput = HiddenStrings.HiddenStringTable.Get(234588);
            this.numericEditorFirst.Name = HiddenStrings.HiddenStringTable.Get(234618);
            this.numericEditorFirst.NumericType = NumericType.Double;
            this.numericEditorFirst.PromptChar = ' ';
            ((Control)(this.numericEditorFirst)).Size = new Size(100, 0x15);
            ((Control)(this.numericEditorFirst)).TabIndex = 0;
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(0x14e, 0x83);
            this.Controls.Add(this.numericEditorSecond);
            this.Controls.Add(this.numericEditorFirst);
            this.Name = HiddenStrings.HiddenStringTable.Get(234628);
            this.Text = HiddenStrings.HiddenStringTable.Get(234672);
            ((ISupportInitialize)(this.numericEditorSecond)).EndInit();
            ((ISupportInitialize)(this.numericEditorFirst)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
