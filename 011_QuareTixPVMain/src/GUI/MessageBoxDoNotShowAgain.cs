/*
 * Shows a fixed-size dialog with read-only formatted text, an OK button and a checkbox, and
 * records whether the box was ticked when OK was pressed. The constructor builds the layout,
 * applies the shared GUI configuration, then sets the text and title; the caller reads
 * DoNotShowAgain after the form closes.
 */
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using Infragistics.Win;
using Infragistics.Win.FormattedLinkLabel;
using Infragistics.Win.UltraWinScrollBar;
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;


namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Window that provides a message box with an option to not show it again
    /// </summary>
    public partial class MessageBoxDoNotShowAgain : Form
    {
        /// <summary>
        /// Stays false unless OK is clicked, so closing the window any other way leaves it false.
        /// </summary>
        public bool DoNotShowAgain
        {
            get; private set;
        }

        /// <summary>
        /// Constructs the message box for the passed text
        /// </summary>
        /// <param name="text">Text to display</param>
        public MessageBoxDoNotShowAgain(string text)
        {
            components = null;
            // Must run first, because the following lines use the controls it creates.
            this.InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
            this.ultraFormattedTextEditor1.Value = text;
            this.ultraFormattedTextEditor1.BorderStyle = UIElementBorderStyle.None;
            panel1_2.BackColor = GuiConfig.Instance.BackGround;
            StartPosition = FormStartPosition.CenterParent;
            this.Text = String.Format(
                HiddenStrings.HiddenStringTable.Get(94466),
                ProgramInfo.ProductName,
                Resources.RS_Fehler);
        }

        private void button1_Click(object sender, EventArgs e)
        {
                // The button also carries DialogResult.OK, so a modal ShowDialog call returns OK.
                DoNotShowAgain = checkBox1.Checked;
                Close();
        }

        /// <summary>
        /// Releases the managed resources used by this Control.
        /// </summary>
        /// <param name="disposing">True to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // Neither the constructor nor InitializeComponent assigns components, so base.Dispose
            // releases the child controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }
        /// <summary>
        /// Row 0 of the outer table holds the message area and row 1 the button; layout stays
        /// suspended until every control is added.
        /// </summary>
        private void InitializeComponent()
        {
                ComponentResourceManager resources = new ComponentResourceManager(typeof(MessageBoxDoNotShowAgain));
                Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.panel1 = new Panel();
            this.button1 = new Button();
            this.panel3 = new Panel();
            this.panel1_2 = new TableLayoutPanel();
            this.checkBox1 = new CheckBox();
            this.l_doNotShowAgainBelow = new Label();
            this.tableLayoutPanel3 = new TableLayoutPanel();
            this.panel7 = new Panel();
            this.panel4 = new Panel();
            this.ultraFormattedTextEditor1 = new UltraFormattedTextEditor();
            this.tableLayoutPanel1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel1_2.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, HiddenStrings.HiddenStringTable.Get(94484));
            this.tableLayoutPanel1.Controls.Add(this.panel1, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.panel3, 0, 0);
            this.tableLayoutPanel1.Name = HiddenStrings.HiddenStringTable.Get(94510);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.button1);
            resources.ApplyResources(this.panel1, HiddenStrings.HiddenStringTable.Get(94536));
            this.panel1.Name = HiddenStrings.HiddenStringTable.Get(94562);
            // 
            // button1
            // 
            resources.ApplyResources(this.button1, HiddenStrings.HiddenStringTable.Get(94588));
            this.button1.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.button1.Name = HiddenStrings.HiddenStringTable.Get(94602);
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(240)))), ((int)(((byte)(246)))), ((int)(((byte)(254)))));
            this.panel3.Controls.Add(this.panel1_2);
            resources.ApplyResources(this.panel3, HiddenStrings.HiddenStringTable.Get(94616));
            this.panel3.Name = HiddenStrings.HiddenStringTable.Get(94644);
            // 
            // panel1_2
            // 
            resources.ApplyResources(this.panel1_2, HiddenStrings.HiddenStringTable.Get(94672));
            this.panel1_2.Controls.Add(this.tableLayoutPanel3, 1, 1);
            this.panel1_2.Controls.Add(this.l_doNotShowAgainBelow, 1, 4);
            this.panel1_2.Controls.Add(this.checkBox1, 1, 3);
            this.panel1_2.Name = HiddenStrings.HiddenStringTable.Get(94710);
            // 
            // checkBox1
            // 
            resources.ApplyResources(this.checkBox1, HiddenStrings.HiddenStringTable.Get(94748));
            this.checkBox1.Name = HiddenStrings.HiddenStringTable.Get(94796);
            this.checkBox1.UseVisualStyleBackColor = true;
            // 
            // l_doNotShowAgainBelow
            // 
            resources.ApplyResources(this.l_doNotShowAgainBelow, HiddenStrings.HiddenStringTable.Get(94844));
            this.l_doNotShowAgainBelow.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.l_doNotShowAgainBelow.Name = HiddenStrings.HiddenStringTable.Get(94884);
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, HiddenStrings.HiddenStringTable.Get(94924));
            this.tableLayoutPanel3.Controls.Add(this.panel7, 2, 0);
            this.tableLayoutPanel3.Controls.Add(this.panel4, 0, 0);
            this.tableLayoutPanel3.Controls.Add(this.ultraFormattedTextEditor1, 1, 0);
            this.tableLayoutPanel3.Name = HiddenStrings.HiddenStringTable.Get(94968);
            // 
            // panel7
            // 
            this.panel7.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(64)))), ((int)(((byte)(0)))));
            resources.ApplyResources(this.panel7, HiddenStrings.HiddenStringTable.Get(95012));
            this.panel7.Name = HiddenStrings.HiddenStringTable.Get(95028);
            // 
            // panel4
            // 
            this.panel4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(64)))), ((int)(((byte)(0)))));
            resources.ApplyResources(this.panel4, HiddenStrings.HiddenStringTable.Get(95044));
            this.panel4.Name = HiddenStrings.HiddenStringTable.Get(95060);
            // 
            // ultraFormattedTextEditor1
            // 
            appearance1.BackColor = System.Drawing.Color.Transparent;
            appearance1.BorderColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance1.FontData, HiddenStrings.HiddenStringTable.Get(95076));
            resources.ApplyResources(appearance1, HiddenStrings.HiddenStringTable.Get(95120));
            appearance1.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(95146);
            this.ultraFormattedTextEditor1.Appearance = appearance1;
            this.ultraFormattedTextEditor1.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            resources.ApplyResources(this.ultraFormattedTextEditor1, HiddenStrings.HiddenStringTable.Get(95168));
            this.ultraFormattedTextEditor1.Name = HiddenStrings.HiddenStringTable.Get(95194);
            this.ultraFormattedTextEditor1.ReadOnly = true;
            this.ultraFormattedTextEditor1.ScrollBarDisplayStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarDisplayStyle.Never;
            // 
            // MessageBoxDoNotShowAgain
            // 
            resources.ApplyResources(this, HiddenStrings.HiddenStringTable.Get(95220));
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = HiddenStrings.HiddenStringTable.Get(95234);
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.tableLayoutPanel1.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.panel1_2.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}
