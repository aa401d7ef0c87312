/*
 * An explicit NUnit test opens a form that shows the Horizon control. The form reads a WBV file
 * from a fixed absolute path, builds a HorizonPresenter from an empty cluster dictionary and the
 * file header's geometric data, and docks the control to fill the window.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using NUnit.Framework;
using QuareTix.Common;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.GUI.UserControls;

namespace QuareTix.PV.HelperApplications
{
    [TestFixture]
    public class ClusterListLoad
    {
        /// <summary>
        /// ShowDialog blocks until the window is closed.
        /// </summary>
        [Test, Explicit("Opens a modal window that waits for a person to close it")]
        public void LoadUC()
        {
            var f = new Form1();
            f.ShowDialog();
        }
    }
    public class Form1 : Form
    {
        private IContainer components;
        public Form1()
        {
            this.components = null;
            this.InitializeComponent();

            var cluster = new Dictionary<int, int>();
            var wbvFile = WbvFileReader.GetFileContent(@"C:\Daten\CNC Evratix\PortMon-Projekt\IFF_DLR_Tracking\Leverkusen_East.wbv");
            var pv = new HorizonPresenter(cluster, new GeometricDataFromMeteo(wbvFile.Header));
            var hor = new Horizon(pv);


            hor.Dock = DockStyle.Fill;
            Controls.Add(hor);
        }
        /// <summary>
        /// components stays null here, so base.Dispose does the work, including disposing the
        /// docked Horizon control in Controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Sets a 931 by 602 client area with font-based scaling.
        /// </summary>
        private void InitializeComponent()
        {
            base.SuspendLayout();
            base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            base.ClientSize = new System.Drawing.Size(931, 602);
            base.Name = "Form1";
            this.Text = "Form1";
            base.ResumeLayout(false);
        }
    }
}
