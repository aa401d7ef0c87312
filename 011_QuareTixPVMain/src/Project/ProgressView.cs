/*
 * Shows a modal progress dialog with a read-only message beside an animated activity indicator.
 * The constructor builds the controls from resources, then overrides the animation speed and
 * window style. The explicit IProgressView members pass Close and ShowDialog through to the form.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.UltraActivityIndicator;

namespace QuareTix.PV.Main.Project
{
    public class ProgressView : Form, IProgressView
    {
        private const int _pbwidth = 5;

        private IContainer components;
        private UltraActivityIndicator UAIndicator;
        private RichTextBox windowText;

        public ProgressView(string windowText)
        {
            components = null;
            this.InitializeComponent();
            this.windowText.Text = windowText;

            // Replaces the speed of 10 set in InitializeComponent when the OS major version is 5
            // or lower; major version 10 keeps 10.
            UAIndicator.AnimationSpeed = System.Environment.OSVersion.Version.Major <= 5 ? 100 : 10;
            UAIndicator.AnimationEnabled = true;
            BackColor = System.Drawing.Color.FromArgb(255, 231, 231, 231);
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
        }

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
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ProgressView));
            this.UAIndicator = new UltraActivityIndicator();
            this.windowText = new RichTextBox();
            this.SuspendLayout();
            // 
            // UAIndicator
            // 
            this.UAIndicator.AnimationEnabled = true;
            this.UAIndicator.AnimationSpeed = 10;
            this.UAIndicator.CausesValidation = true;
            resources.ApplyResources(this.UAIndicator, "UAIndicator");
            this.UAIndicator.MarqueeMarkerWidth = 50;
            this.UAIndicator.Name = "UAIndicator";
            this.UAIndicator.TabStop = true;
            // 
            // windowText
            // 
            this.windowText.BackColor = System.Drawing.Color.White;
            this.windowText.BorderStyle = BorderStyle.None;
            resources.ApplyResources(this.windowText, "windowText");
            this.windowText.Name = "windowText";
            this.windowText.ReadOnly = true;
            // 
            // ProgressView
            // 
            this.AutoScaleMode = AutoScaleMode.None;
            this.AutoValidate = AutoValidate.EnablePreventFocusChange;
            resources.ApplyResources(this, "$this");
            this.ControlBox = false;
            this.Controls.Add(this.windowText);
            this.Controls.Add(this.UAIndicator);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "ProgressView";
            this.ResumeLayout(false);
        }

        void IProgressView.Close()
        {
            this.Close();
        }

        /// <summary>
        /// Blocks the caller until the form closes.
        /// </summary>
        DialogResult IProgressView.ShowDialog()
        {
            return ShowDialog();
        }
    }
}
