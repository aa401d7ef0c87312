/*
 * Shows one Cluster as a tile. A group box holds an inverter row (AnzahlWR and WRType name) and a
 * battery row (series, parallel and total count with BattType name), and a separate label shows
 * Haeufigkeit. InitializeComponent builds the controls, then the constructor fills them from the
 * cluster, which it keeps. The two info pictures open database edit views for the inverter or
 * battery type. The VSClickEvent and DoubleClickEvent setters let a host react to clicks on the
 * tile's parts.
 */
namespace QuareTix.PV.Main.GUI
{
    using QuareTix.PV.Main.Cluster;
    using QuareTix.PV.Main.DB;
    using Infragistics.Win.Misc;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    
    public class BidiInvClusterWiring : UserControl
    {
        private EventHandler clickEvent;
        private EventHandler doubleClickEvent;
        private Cluster cluster;
        private Dictionary<Guid, Color> modulFeldFarbe;
        private IContainer components;
        private TableLayoutPanel tblInverter;
        private Label lblInverterCount;
        private Label lblInverter;
        private PictureBox pictureBoxInverter;
        private UltraGroupBox grpCluster;
        private Label lblOccurrence;
        private PictureBox pictureBoxInverterInfo;
        private PictureBox pictureBoxInverterTimes;
        private TableLayoutPanel tblBattery;
        private PictureBox pictureBoxBatteryTimes;
        private Label lblBattery;
        private Label lblBatteryCount;
        private PictureBox pictureBoxBattery;
        private PictureBox pictureBoxBatteryInfo;
        
        public BidiInvClusterWiring(Cluster Bidicluster)
        {
            this.components = null;
            this.cluster = Bidicluster;
            // InitializeComponent has to run before the assignments below, because the labels they
            // write to are created there.
            this.InitializeComponent();
            this.lblInverterCount.Text = Bidicluster.AnzahlWR.ToString();
            this.lblInverter.Text = Bidicluster.WRType.Name;
            // With no battery type the whole battery row is hidden, so its info picture, whose
            // handler reads BattType.ID, cannot be clicked.
            if ((Bidicluster.BattType == null))
            {
                this.tblBattery.Visible = false;
            }
            else
            {
                // Series count, parallel count and their product are joined with string-table
                // text; for example 2 in series and 3 in parallel show 2, 3 and 6.
                this.lblBatteryCount.Text = (((((Bidicluster.Battnumber_Serie.ToString() + HiddenStrings.HiddenStringTable.Get(234686)) 
                            + Bidicluster.Battnumber_Parallel.ToString()) 
                            + HiddenStrings.HiddenStringTable.Get(234696)) 
                            + (Bidicluster.Battnumber_Serie * Bidicluster.Battnumber_Parallel).ToString()) 
                            + HiddenStrings.HiddenStringTable.Get(234706));
                this.lblBattery.Text = Bidicluster.BattType.Name;
            }
            // The occurrence count is shown followed by a string-table suffix.
            this.lblOccurrence.Text = (Bidicluster.Haeufigkeit + HiddenStrings.HiddenStringTable.Get(234714));
        }
        
        public Dictionary<Guid, Color> ModulFeldFarbe
        {
            get
            {
                return this.modulFeldFarbe;
            }
            set
            {
                this.modulFeldFarbe = value;
            }
        }
        
        /// <summary>
        /// The setter adds the handler to the tile itself, the group box, both row tables and the
        /// labels and pictures in them, so a click on those parts reaches the host; the getter
        /// returns the last handler assigned.
        /// </summary>
        public EventHandler VSClickEvent
        {
            get
            {
                return this.clickEvent;
            }
            set
            {
                ((UserControl)(this)).Click += value;
                this.tblInverter.Click += value;
                this.lblInverterCount.Click += value;
                this.lblInverter.Click += value;
                this.pictureBoxInverter.Click += value;
                this.pictureBoxBatteryInfo.Click += value;
                this.pictureBoxBattery.Click += value;
                this.pictureBoxInverterTimes.Click += value;
                this.pictureBoxBatteryTimes.Click += value;
                this.lblBattery.Click += value;
                this.lblBatteryCount.Click += value;
                this.pictureBoxInverterInfo.Click += value;
                ((Control)(this.grpCluster)).Click += value;
                this.tblBattery.Click += value;
                this.clickEvent = value;
            }
        }
        
        /// <summary>
        /// Wired like VSClickEvent, but to DoubleClick on the same controls.
        /// </summary>
        public EventHandler DoubleClickEvent
        {
            get
            {
                return this.doubleClickEvent;
            }
            set
            {
                ((UserControl)(this)).DoubleClick += value;
                this.tblInverter.DoubleClick += value;
                this.lblInverterCount.DoubleClick += value;
                this.lblInverter.DoubleClick += value;
                this.pictureBoxInverter.DoubleClick += value;
                this.pictureBoxBatteryInfo.DoubleClick += value;
                this.pictureBoxBattery.DoubleClick += value;
                this.pictureBoxInverterTimes.DoubleClick += value;
                this.pictureBoxBatteryTimes.DoubleClick += value;
                this.lblBattery.DoubleClick += value;
                this.lblBatteryCount.DoubleClick += value;
                this.pictureBoxInverterInfo.DoubleClick += value;
                ((Control)(this.grpCluster)).DoubleClick += value;
                this.tblBattery.DoubleClick += value;
                this.doubleClickEvent = value;
            }
        }
        
        /// <summary>
        /// Opens the edit view for this cluster's inverter type by its ID; a click here also runs
        /// any VSClickEvent handler, since both are attached to the same Click event.
        /// </summary>
        private void PictureBoxInverterInfo_Click(object sender, EventArgs e)
        {
            PVDBViewLoader viewLoader = new PVDBViewLoader();
            viewLoader.LoadBatterieInvEditView(true, this.cluster.WRType.ID);
        }
        
        /// <summary>
        /// Opens the edit view for the battery type by its ID; reachable only while the battery row
        /// is visible.
        /// </summary>
        private void PictureBoxBatteryInfo_Click(object sender, EventArgs e)
        {
            PVDBViewLoader viewLoader = new PVDBViewLoader();
            viewLoader.LoadBatterieEditView(true, this.cluster.BattType.ID);
        }
        
        protected override void Dispose(bool disposing)
        {
            if ((disposing && (this.components != null)))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        
        /// <summary>
        /// Controls are created and their layout suspended. Each row table then gets five columns
        /// in order: count, times picture, info picture, device picture, type name. Sizes and
        /// positions come from the resource file through ApplyResources, and the two info pictures
        /// get a hand cursor and their click handlers before layout resumes.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(BidiInvClusterWiring));
            this.tblInverter = new TableLayoutPanel();
            this.lblInverterCount = new Label();
            this.lblInverter = new Label();
            this.pictureBoxInverterTimes = new PictureBox();
            this.pictureBoxInverterInfo = new PictureBox();
            this.pictureBoxInverter = new PictureBox();
            this.grpCluster = new UltraGroupBox();
            this.tblBattery = new TableLayoutPanel();
            this.pictureBoxBatteryTimes = new PictureBox();
            this.lblBattery = new Label();
            this.lblBatteryCount = new Label();
            this.pictureBoxBattery = new PictureBox();
            this.pictureBoxBatteryInfo = new PictureBox();
            this.lblOccurrence = new Label();
            this.tblInverter.SuspendLayout();
            ((ISupportInitialize)(this.pictureBoxInverterTimes)).BeginInit();
            ((ISupportInitialize)(this.pictureBoxInverterInfo)).BeginInit();
            ((ISupportInitialize)(this.pictureBoxInverter)).BeginInit();
            ((ISupportInitialize)(this.grpCluster)).BeginInit();
            ((Control)(this.grpCluster)).SuspendLayout();
            this.tblBattery.SuspendLayout();
            ((ISupportInitialize)(this.pictureBoxBatteryTimes)).BeginInit();
            ((ISupportInitialize)(this.pictureBoxBattery)).BeginInit();
            ((ISupportInitialize)(this.pictureBoxBatteryInfo)).BeginInit();
            this.SuspendLayout();
            resources.ApplyResources(this.tblInverter, HiddenStrings.HiddenStringTable.Get(234724));
            this.tblInverter.Controls.Add(this.lblInverterCount, 0, 0);
            this.tblInverter.Controls.Add(this.lblInverter, 4, 0);
            this.tblInverter.Controls.Add(this.pictureBoxInverterTimes, 1, 0);
            this.tblInverter.Controls.Add(this.pictureBoxInverterInfo, 2, 0);
            this.tblInverter.Controls.Add(this.pictureBoxInverter, 3, 0);
            this.tblInverter.Name = HiddenStrings.HiddenStringTable.Get(234738);
            resources.ApplyResources(this.lblInverterCount, HiddenStrings.HiddenStringTable.Get(234752));
            this.lblInverterCount.Name = HiddenStrings.HiddenStringTable.Get(234780);
            resources.ApplyResources(this.lblInverter, HiddenStrings.HiddenStringTable.Get(234808));
            this.lblInverter.Name = HiddenStrings.HiddenStringTable.Get(234832);
            resources.ApplyResources(this.pictureBoxInverterTimes, HiddenStrings.HiddenStringTable.Get(234856));
            this.pictureBoxInverterTimes.Image = ((Image)(Images.mal));
            this.pictureBoxInverterTimes.Name = HiddenStrings.HiddenStringTable.Get(234864);
            this.pictureBoxInverterTimes.TabStop = false;
            resources.ApplyResources(this.pictureBoxInverterInfo, HiddenStrings.HiddenStringTable.Get(234872));
            this.pictureBoxInverterInfo.Cursor = Cursors.Hand;
            this.pictureBoxInverterInfo.Image = ((Image)(Images.meldungen_info));
            this.pictureBoxInverterInfo.Name = HiddenStrings.HiddenStringTable.Get(234896);
            this.pictureBoxInverterInfo.TabStop = false;
            this.pictureBoxInverterInfo.Tag = HiddenStrings.HiddenStringTable.Get(234920);
            this.pictureBoxInverterInfo.Click += new EventHandler(this.PictureBoxInverterInfo_Click);
            resources.ApplyResources(this.pictureBoxInverter, HiddenStrings.HiddenStringTable.Get(234926));
            this.pictureBoxInverter.Image = ((Image)(Images.SI5048_16));
            this.pictureBoxInverter.Name = HiddenStrings.HiddenStringTable.Get(234952);
            this.pictureBoxInverter.TabStop = false;
            ((Control)(this.grpCluster)).Controls.Add(this.tblBattery);
            ((Control)(this.grpCluster)).Controls.Add(this.tblInverter);
            resources.ApplyResources(this.grpCluster, HiddenStrings.HiddenStringTable.Get(234978));
            ((Control)(this.grpCluster)).Name = HiddenStrings.HiddenStringTable.Get(235000);
            resources.ApplyResources(this.tblBattery, HiddenStrings.HiddenStringTable.Get(235022));
            this.tblBattery.Controls.Add(this.pictureBoxBatteryTimes, 1, 0);
            this.tblBattery.Controls.Add(this.lblBattery, 4, 0);
            this.tblBattery.Controls.Add(this.lblBatteryCount, 0, 0);
            this.tblBattery.Controls.Add(this.pictureBoxBattery, 3, 0);
            this.tblBattery.Controls.Add(this.pictureBoxBatteryInfo, 2, 0);
            this.tblBattery.Name = HiddenStrings.HiddenStringTable.Get(235048);
            resources.ApplyResources(this.pictureBoxBatteryTimes, HiddenStrings.HiddenStringTable.Get(235074));
            this.pictureBoxBatteryTimes.Image = ((Image)(Images.mal));
            this.pictureBoxBatteryTimes.Name = HiddenStrings.HiddenStringTable.Get(235082);
            this.pictureBoxBatteryTimes.TabStop = false;
            resources.ApplyResources(this.lblBattery, HiddenStrings.HiddenStringTable.Get(235090));
            this.lblBattery.Name = HiddenStrings.HiddenStringTable.Get(235116);
            resources.ApplyResources(this.lblBatteryCount, HiddenStrings.HiddenStringTable.Get(235142));
            this.lblBatteryCount.Name = HiddenStrings.HiddenStringTable.Get(235172);
            resources.ApplyResources(this.pictureBoxBattery, HiddenStrings.HiddenStringTable.Get(235202));
            this.pictureBoxBattery.Image = ((Image)(Images.batterie));
            this.pictureBoxBattery.Name = HiddenStrings.HiddenStringTable.Get(235226);
            this.pictureBoxBattery.TabStop = false;
            resources.ApplyResources(this.pictureBoxBatteryInfo, HiddenStrings.HiddenStringTable.Get(235250));
            this.pictureBoxBatteryInfo.Cursor = Cursors.Hand;
            this.pictureBoxBatteryInfo.Image = ((Image)(Images.meldungen_info));
            this.pictureBoxBatteryInfo.Name = HiddenStrings.HiddenStringTable.Get(235282);
            this.pictureBoxBatteryInfo.TabStop = false;
            this.pictureBoxBatteryInfo.Click += new EventHandler(this.PictureBoxBatteryInfo_Click);
            resources.ApplyResources(this.lblOccurrence, HiddenStrings.HiddenStringTable.Get(235314));
            this.lblOccurrence.Name = HiddenStrings.HiddenStringTable.Get(235344);
            resources.ApplyResources(this, HiddenStrings.HiddenStringTable.Get(235374));
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.lblOccurrence);
            this.Controls.Add(this.grpCluster);
            this.Name = HiddenStrings.HiddenStringTable.Get(235388);
            this.tblInverter.ResumeLayout(false);
            this.tblInverter.PerformLayout();
            ((ISupportInitialize)(this.pictureBoxInverterTimes)).EndInit();
            ((ISupportInitialize)(this.pictureBoxInverterInfo)).EndInit();
            ((ISupportInitialize)(this.pictureBoxInverter)).EndInit();
            ((ISupportInitialize)(this.grpCluster)).EndInit();
            ((Control)(this.grpCluster)).ResumeLayout(false);
            this.tblBattery.ResumeLayout(false);
            this.tblBattery.PerformLayout();
            ((ISupportInitialize)(this.pictureBoxBatteryTimes)).EndInit();
            ((ISupportInitialize)(this.pictureBoxBattery)).EndInit();
            ((ISupportInitialize)(this.pictureBoxBatteryInfo)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
