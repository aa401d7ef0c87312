using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using QuareTix.Simulation;

namespace QuareTix.PV.Main.GUI
{
    //--------------------------------------------------------------------------------
    // DO NOT EDIT in Designer !!
    //--------------------------------------------------------------------------------
    /// <summary>
    /// Userkontrol zur Darstellung einer Chart.
    /// </summary>
    public class ChartÜberblickSMA : UserControl
    {
        private IContainer components = null;
        public Chart chart1;
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem kopierenToolStripMenuItem;

        //--------------------------------------------------------------------------------
        #region Konstruktoren
        //--------------------------------------------------------------------------------

        /// <summary>
        /// Konstruktor.
        /// </summary>
        public ChartÜberblickSMA()
        {
            InitializeComponent();
        }

        #endregion

        //--------------------------------------------------------------------------------
        private void chart1_ContextMenuCopyToClipboard_Click(object sender, EventArgs e)
        {
            if (contextMenuStrip1.SourceControl is Chart)
            {
                using (MemoryStream ms = new MemoryStream())
                {
                    chart1.SaveImage(ms, ChartImageFormat.Bmp);
                    //--------------------------------------------------------------------------------
                    using (Bitmap bmp = new Bitmap(ms))
                    {
                        Clipboard.SetImage(bmp);
                    }
                }
            }
        }
        //--------------------------------------------------------------------------------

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
            components = new Container();
            ChartArea chartArea1 = new ChartArea();
            Legend legend1 = new Legend();
            Series series1 = new Series();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ChartÜberblickSMA));
            chart1 = new Chart();
            contextMenuStrip1 = new ContextMenuStrip(components);
            kopierenToolStripMenuItem = new ToolStripMenuItem();
            ((ISupportInitialize)chart1).BeginInit();
            contextMenuStrip1.SuspendLayout();
            SuspendLayout();
            //
            // chart1
            //
            chartArea1.Name = "ChartArea1";
            chart1.ChartAreas.Add(chartArea1);
            chart1.ContextMenuStrip = contextMenuStrip1;
            chart1.Dock = DockStyle.Fill;
            legend1.Alignment = StringAlignment.Center;
            legend1.Docking = Docking.Bottom;
            legend1.Name = "Legend1";
            chart1.Legends.Add(legend1);
            chart1.Location = new Point(0, 0);
            chart1.Name = "chart1";
            series1.ChartArea = "ChartArea1";
            series1.Legend = "Legend1";
            series1.Name = "Series1";
            chart1.Series.Add(series1);
            chart1.Size = new Size(478, 347);
            chart1.TabIndex = 20;
            //
            // contextMenuStrip1
            //
            contextMenuStrip1.Items.AddRange(new ToolStripItem[] { kopierenToolStripMenuItem });
            contextMenuStrip1.Name = "contextMenuStrip1";
            contextMenuStrip1.Size = new Size(164, 26);
            //
            // kopierenToolStripMenuItem
            //
            kopierenToolStripMenuItem.Image = (Image)resources.GetObject("kopierenToolStripMenuItem.Image");
            kopierenToolStripMenuItem.Name = "kopierenToolStripMenuItem";
            kopierenToolStripMenuItem.ShortcutKeys = Keys.Control | Keys.C;
            kopierenToolStripMenuItem.Size = new Size(163, 22);
            kopierenToolStripMenuItem.Text = "Kopieren";
            kopierenToolStripMenuItem.Click += new EventHandler(chart1_ContextMenuCopyToClipboard_Click);
            //
            // ChartÜberblickSMA
            //
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(chart1);
            Name = "ChartÜberblickSMA";
            Size = new Size(478, 347);
            ((ISupportInitialize)chart1).EndInit();
            contextMenuStrip1.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
