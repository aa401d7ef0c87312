namespace QuareTix.PV.Main.GUI {
    partial class ucPlan {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucPlan));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.copyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.drawingPanel = new Infragistics.Win.Misc.UltraPanel();
            this.pictbxSchaltplan = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.grpDisplay = new Infragistics.Win.Misc.UltraGroupBox();
            this.checkBoxMitBezeichnung = new System.Windows.Forms.CheckBox();
            this.checkBoxMitZR = new System.Windows.Forms.CheckBox();
            this.grpExport = new Infragistics.Win.Misc.UltraGroupBox();
            this.btnCreateDXF = new Infragistics.Win.Misc.UltraButton();
            this.pdfButton = new Infragistics.Win.Misc.UltraButton();
            this.pnlPaperFormat = new System.Windows.Forms.Panel();
            this.lblPaperFormat = new System.Windows.Forms.Label();
            this.cmbPaperFormat = new System.Windows.Forms.ComboBox();
            this.contextMenuStrip1.SuspendLayout();
            this.tableLayoutPanelMain.SuspendLayout();
            this.drawingPanel.ClientArea.SuspendLayout();
            this.drawingPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpDisplay)).BeginInit();
            this.grpDisplay.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpExport)).BeginInit();
            this.grpExport.SuspendLayout();
            this.pnlPaperFormat.SuspendLayout();
            this.SuspendLayout();
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.copyToolStripMenuItem});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            resources.ApplyResources(this.contextMenuStrip1, "contextMenuStrip1");
            this.contextMenuStrip1.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.contextMenuStrip1_ItemClicked);
            // 
            // copyToolStripMenuItem
            // 
            resources.ApplyResources(this.copyToolStripMenuItem, "copyToolStripMenuItem");
            this.copyToolStripMenuItem.Name = "copyToolStripMenuItem";
            // 
            // tableLayoutPanelMain
            // 
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.drawingPanel, 1, 2);
            this.tableLayoutPanelMain.Controls.Add(this.grpDisplay, 1, 3);
            this.tableLayoutPanelMain.Controls.Add(this.grpExport, 2, 3);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // drawingPanel
            // 
            this.drawingPanel.AutoScroll = true;
            this.drawingPanel.BorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4;
            // 
            // drawingPanel.ClientArea
            // 
            this.drawingPanel.ClientArea.Controls.Add(this.pictbxSchaltplan);
            this.tableLayoutPanelMain.SetColumnSpan(this.drawingPanel, 2);
            this.drawingPanel.ContextMenuStrip = this.contextMenuStrip1;
            resources.ApplyResources(this.drawingPanel, "drawingPanel");
            this.drawingPanel.Name = "drawingPanel";
            this.drawingPanel.Resize += new System.EventHandler(this.SchaltplanGroesseAendern);
            // 
            // pictbxSchaltplan
            // 
            resources.ApplyResources(this.pictbxSchaltplan, "pictbxSchaltplan");
            this.pictbxSchaltplan.BorderShadowColor = System.Drawing.Color.Empty;
            this.pictbxSchaltplan.ContextMenuStrip = this.contextMenuStrip1;
            this.pictbxSchaltplan.Name = "pictbxSchaltplan";
            // 
            // grpDisplay
            // 
            this.grpDisplay.Controls.Add(this.checkBoxMitBezeichnung);
            this.grpDisplay.Controls.Add(this.checkBoxMitZR);
            resources.ApplyResources(this.grpDisplay, "grpDisplay");
            this.grpDisplay.Name = "grpDisplay";
            // 
            // checkBoxMitBezeichnung
            // 
            resources.ApplyResources(this.checkBoxMitBezeichnung, "checkBoxMitBezeichnung");
            this.checkBoxMitBezeichnung.Name = "checkBoxMitBezeichnung";
            this.checkBoxMitBezeichnung.UseVisualStyleBackColor = true;
            this.checkBoxMitBezeichnung.CheckedChanged += new System.EventHandler(this.MitLegendeAnzeigen);
            // 
            // checkBoxMitZR
            // 
            resources.ApplyResources(this.checkBoxMitZR, "checkBoxMitZR");
            this.checkBoxMitZR.Name = "checkBoxMitZR";
            this.checkBoxMitZR.UseVisualStyleBackColor = true;
            this.checkBoxMitZR.Click += new System.EventHandler(this.MitZeichnungsrahmenAnzeigen);
            // 
            // grpExport
            // 
            this.grpExport.Controls.Add(this.btnCreateDXF);
            this.grpExport.Controls.Add(this.pdfButton);
            this.grpExport.Controls.Add(this.pnlPaperFormat);
            resources.ApplyResources(this.grpExport, "grpExport");
            this.grpExport.Name = "grpExport";
            // 
            // btnCreateDXF
            // 
            appearance1.Image = Images.speichern;
            resources.ApplyResources(appearance1, "appearance1");
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            appearance1.ForceApplyResources = "FontData|";
            this.btnCreateDXF.Appearance = appearance1;
            resources.ApplyResources(this.btnCreateDXF, "btnCreateDXF");
            this.btnCreateDXF.Name = "btnCreateDXF";
            this.btnCreateDXF.Click += new System.EventHandler(this.btnCreateDXF_Click);
            // 
            // pdfButton
            // 
            appearance2.Image = resources.GetObject("appearance2.Image");
            resources.ApplyResources(appearance2, "appearance2");
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            appearance2.ForceApplyResources = "FontData|";
            this.pdfButton.Appearance = appearance2;
            resources.ApplyResources(this.pdfButton, "pdfButton");
            this.pdfButton.Name = "pdfButton";
            this.pdfButton.Click += new System.EventHandler(this.pdfButton_Click);
            // 
            // pnlPaperFormat
            // 
            this.pnlPaperFormat.Controls.Add(this.lblPaperFormat);
            this.pnlPaperFormat.Controls.Add(this.cmbPaperFormat);
            resources.ApplyResources(this.pnlPaperFormat, "pnlPaperFormat");
            this.pnlPaperFormat.Name = "pnlPaperFormat";
            // 
            // lblPaperFormat
            // 
            resources.ApplyResources(this.lblPaperFormat, "lblPaperFormat");
            this.lblPaperFormat.Name = "lblPaperFormat";
            // 
            // cmbPaperFormat
            // 
            this.cmbPaperFormat.FormattingEnabled = true;
            this.cmbPaperFormat.Items.AddRange(new object[] {
            resources.GetString("cmbPaperFormat.Items"),
            resources.GetString("cmbPaperFormat.Items1"),
            resources.GetString("cmbPaperFormat.Items2"),
            resources.GetString("cmbPaperFormat.Items3"),
            resources.GetString("cmbPaperFormat.Items4")});
            resources.ApplyResources(this.cmbPaperFormat, "cmbPaperFormat");
            this.cmbPaperFormat.Name = "cmbPaperFormat";
            this.cmbPaperFormat.SelectedIndexChanged += new System.EventHandler(this.cmbPaperFormat_SelectedIndexChanged);
            // 
            // ucPlan
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.Name = "ucPlan";
            this.Tag = "ucPlan";
            this.contextMenuStrip1.ResumeLayout(false);
            this.tableLayoutPanelMain.ResumeLayout(false);
            this.drawingPanel.ClientArea.ResumeLayout(false);
            this.drawingPanel.ClientArea.PerformLayout();
            this.drawingPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grpDisplay)).EndInit();
            this.grpDisplay.ResumeLayout(false);
            this.grpDisplay.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpExport)).EndInit();
            this.grpExport.ResumeLayout(false);
            this.pnlPaperFormat.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
        private Infragistics.Win.Misc.UltraPanel drawingPanel;
        private Infragistics.Win.UltraWinEditors.UltraPictureBox pictbxSchaltplan;
        private System.Windows.Forms.CheckBox checkBoxMitZR;
        private System.Windows.Forms.CheckBox checkBoxMitBezeichnung;
        private System.Windows.Forms.Panel pnlPaperFormat;
        private System.Windows.Forms.Label lblPaperFormat;
        private System.Windows.Forms.ComboBox cmbPaperFormat;
        private Infragistics.Win.Misc.UltraButton pdfButton;
        private Infragistics.Win.Misc.UltraButton btnCreateDXF;
        private Infragistics.Win.Misc.UltraGroupBox grpDisplay;
        private Infragistics.Win.Misc.UltraGroupBox grpExport;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem copyToolStripMenuItem;
    }
}
