namespace QuareTix.PV.Main.GUI
{
  partial class ucPresentation
  {
    private System.ComponentModel.IContainer components = null;

    protected override void Dispose( bool disposing )
    {
      if( disposing && ( components != null ) )
      {
        components.Dispose();
      }
      base.Dispose( disposing );
    }

    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( ucPresentation ) );
      Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
      this.u_TableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
      this.u_GroupBoxWindowsDocument = new Infragistics.Win.Misc.UltraGroupBox();
      this.m_btnPrint = new Infragistics.Win.Misc.UltraButton();
      this.m_BtnMail = new Infragistics.Win.Misc.UltraButton();
      this.u_PictureBoxReport = new System.Windows.Forms.PictureBox();
      this.m_LabelPrintReportSettings = new System.Windows.Forms.LinkLabel();
      this.m_btnDesigner = new System.Windows.Forms.Button();
      this.u_GroupBoxCsvExport = new Infragistics.Win.Misc.UltraGroupBox();
      this.m_BtnStartSimulation = new System.Windows.Forms.Button();
      this.u_LinkLabelSettingsExport = new System.Windows.Forms.LinkLabel();
      this.u_LabelHourlySimResults = new System.Windows.Forms.Label();
      this.u_btnExportHourlyExcelCSV = new Infragistics.Win.Misc.UltraButton();
      this.u_PictureBoxCsv = new System.Windows.Forms.PictureBox();
      this.m_LinkCSVExport = new System.Windows.Forms.LinkLabel();
      this.u_TableLayoutPanel.SuspendLayout();
      ( (System.ComponentModel.ISupportInitialize)( this.u_GroupBoxWindowsDocument ) ).BeginInit();
      this.u_GroupBoxWindowsDocument.SuspendLayout();
      ( (System.ComponentModel.ISupportInitialize)( this.u_PictureBoxReport ) ).BeginInit();
      ( (System.ComponentModel.ISupportInitialize)( this.u_GroupBoxCsvExport ) ).BeginInit();
      this.u_GroupBoxCsvExport.SuspendLayout();
      ( (System.ComponentModel.ISupportInitialize)( this.u_PictureBoxCsv ) ).BeginInit();
      this.SuspendLayout();
      // 
      // u_TableLayoutPanel
      // 
      resources.ApplyResources( this.u_TableLayoutPanel, "u_TableLayoutPanel" );
      this.u_TableLayoutPanel.Controls.Add( this.u_GroupBoxWindowsDocument, 1, 2 );
      this.u_TableLayoutPanel.Controls.Add( this.u_GroupBoxCsvExport, 1, 3 );
      this.u_TableLayoutPanel.Controls.Add( this.m_LinkCSVExport, 1, 4 );
      this.u_TableLayoutPanel.Name = "u_TableLayoutPanel";
      // 
      // u_GroupBoxWindowsDocument
      // 
      this.u_TableLayoutPanel.SetColumnSpan( this.u_GroupBoxWindowsDocument, 3 );
      this.u_GroupBoxWindowsDocument.Controls.Add( this.m_btnPrint );
      this.u_GroupBoxWindowsDocument.Controls.Add( this.m_BtnMail );
      this.u_GroupBoxWindowsDocument.Controls.Add( this.u_PictureBoxReport );
      this.u_GroupBoxWindowsDocument.Controls.Add( this.m_LabelPrintReportSettings );
      this.u_GroupBoxWindowsDocument.Controls.Add( this.m_btnDesigner );
      resources.ApplyResources( this.u_GroupBoxWindowsDocument, "u_GroupBoxWindowsDocument" );
      this.u_GroupBoxWindowsDocument.Name = "u_GroupBoxWindowsDocument";
      // 
      // m_btnPrint
      // 
      resources.ApplyResources( appearance1, "appearance1" );
      resources.ApplyResources( appearance1.FontData, "appearance1.FontData" );
      appearance1.ForceApplyResources = "FontData|";
      this.m_btnPrint.Appearance = appearance1;
      resources.ApplyResources( this.m_btnPrint, "m_btnPrint" );
      this.m_btnPrint.Name = "m_btnPrint";
      this.m_btnPrint.Click += new System.EventHandler( this.m_btnShowReport_Click );
      // 
      // m_BtnMail
      // 
      appearance2.Image = resources.GetObject( "appearance2.Image" );
      resources.ApplyResources( appearance2, "appearance2" );
      resources.ApplyResources( appearance2.FontData, "appearance2.FontData" );
      appearance2.ForceApplyResources = "FontData|";
      this.m_BtnMail.Appearance = appearance2;
      resources.ApplyResources( this.m_BtnMail, "m_BtnMail" );
      this.m_BtnMail.Name = "m_BtnMail";
      this.m_BtnMail.Click += new System.EventHandler( this.m_btnPrint_Click );
      // 
      // u_PictureBoxReport
      // 
      resources.ApplyResources( this.u_PictureBoxReport, "u_PictureBoxReport" );
      this.u_PictureBoxReport.Name = "u_PictureBoxReport";
      this.u_PictureBoxReport.TabStop = false;
      // 
      // m_LabelPrintReportSettings
      // 
      resources.ApplyResources( this.m_LabelPrintReportSettings, "m_LabelPrintReportSettings" );
      this.m_LabelPrintReportSettings.Name = "m_LabelPrintReportSettings";
      this.m_LabelPrintReportSettings.TabStop = true;
      this.m_LabelPrintReportSettings.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler( this.m_LabelPrintReportSettings_LinkClicked );
      // 
      // m_btnDesigner
      // 
      resources.ApplyResources( this.m_btnDesigner, "m_btnDesigner" );
      this.m_btnDesigner.Name = "m_btnDesigner";
      this.m_btnDesigner.UseVisualStyleBackColor = true;
      this.m_btnDesigner.Click += new System.EventHandler( this.m_BtnMail_Click );
      // 
      // u_GroupBoxCsvExport
      // 
      this.u_TableLayoutPanel.SetColumnSpan( this.u_GroupBoxCsvExport, 3 );
      this.u_GroupBoxCsvExport.Controls.Add( this.m_BtnStartSimulation );
      this.u_GroupBoxCsvExport.Controls.Add( this.u_LinkLabelSettingsExport );
      this.u_GroupBoxCsvExport.Controls.Add( this.u_LabelHourlySimResults );
      this.u_GroupBoxCsvExport.Controls.Add( this.u_btnExportHourlyExcelCSV );
      this.u_GroupBoxCsvExport.Controls.Add( this.u_PictureBoxCsv );
      resources.ApplyResources( this.u_GroupBoxCsvExport, "u_GroupBoxCsvExport" );
      this.u_GroupBoxCsvExport.Name = "u_GroupBoxCsvExport";
      // 
      // m_BtnStartSimulation
      // 
      resources.ApplyResources( this.m_BtnStartSimulation, "m_BtnStartSimulation" );
      this.m_BtnStartSimulation.Name = "m_BtnStartSimulation";
      this.m_BtnStartSimulation.UseVisualStyleBackColor = true;
      this.m_BtnStartSimulation.Click += new System.EventHandler( this.m_BtnStartSimulation_Click );
      // 
      // u_LinkLabelSettingsExport
      // 
      resources.ApplyResources( this.u_LinkLabelSettingsExport, "u_LinkLabelSettingsExport" );
      this.u_LinkLabelSettingsExport.Name = "u_LinkLabelSettingsExport";
      this.u_LinkLabelSettingsExport.TabStop = true;
      this.u_LinkLabelSettingsExport.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler( this.u_LinkLabelSettingsExport_LinkClicked );
      // 
      // u_LabelHourlySimResults
      // 
      this.u_LabelHourlySimResults.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
      resources.ApplyResources( this.u_LabelHourlySimResults, "u_LabelHourlySimResults" );
      this.u_LabelHourlySimResults.Name = "u_LabelHourlySimResults";
      // 
      // u_btnExportHourlyExcelCSV
      // 
      appearance3.Image = resources.GetObject( "appearance3.Image" );
      resources.ApplyResources( appearance3.FontData, "appearance3.FontData" );
      resources.ApplyResources( appearance3, "appearance3" );
      appearance3.ForceApplyResources = "FontData|";
      this.u_btnExportHourlyExcelCSV.Appearance = appearance3;
      resources.ApplyResources( this.u_btnExportHourlyExcelCSV, "u_btnExportHourlyExcelCSV" );
      this.u_btnExportHourlyExcelCSV.Name = "u_btnExportHourlyExcelCSV";
      this.u_btnExportHourlyExcelCSV.Click += new System.EventHandler( this.u_btnExportHourlyExcelCSV_Click );
      // 
      // u_PictureBoxCsv
      // 
      resources.ApplyResources( this.u_PictureBoxCsv, "u_PictureBoxCsv" );
      this.u_PictureBoxCsv.Name = "u_PictureBoxCsv";
      this.u_PictureBoxCsv.TabStop = false;
      // 
      // m_LinkCSVExport
      // 
      resources.ApplyResources( this.m_LinkCSVExport, "m_LinkCSVExport" );
      this.m_LinkCSVExport.Name = "m_LinkCSVExport";
      this.m_LinkCSVExport.TabStop = true;
      this.m_LinkCSVExport.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler( this.m_LinkCSVExport_LinkClicked );
      // 
      // ucPresentation
      // 
      resources.ApplyResources( this, "$this" );
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add( this.u_TableLayoutPanel );
      this.Name = "ucPresentation";
      this.Tag = "Presentation";
      this.u_TableLayoutPanel.ResumeLayout( false );
      this.u_TableLayoutPanel.PerformLayout();
      ( (System.ComponentModel.ISupportInitialize)( this.u_GroupBoxWindowsDocument ) ).EndInit();
      this.u_GroupBoxWindowsDocument.ResumeLayout( false );
      this.u_GroupBoxWindowsDocument.PerformLayout();
      ( (System.ComponentModel.ISupportInitialize)( this.u_PictureBoxReport ) ).EndInit();
      ( (System.ComponentModel.ISupportInitialize)( this.u_GroupBoxCsvExport ) ).EndInit();
      this.u_GroupBoxCsvExport.ResumeLayout( false );
      this.u_GroupBoxCsvExport.PerformLayout();
      ( (System.ComponentModel.ISupportInitialize)( this.u_PictureBoxCsv ) ).EndInit();
      this.ResumeLayout( false );
    }

    private System.Windows.Forms.TableLayoutPanel u_TableLayoutPanel;
    private System.Windows.Forms.LinkLabel m_LabelPrintReportSettings;
    private System.Windows.Forms.Button m_btnDesigner;
    private System.Windows.Forms.PictureBox u_PictureBoxReport;
    private System.Windows.Forms.PictureBox u_PictureBoxCsv;
    private Infragistics.Win.Misc.UltraGroupBox u_GroupBoxWindowsDocument;
    private Infragistics.Win.Misc.UltraGroupBox u_GroupBoxCsvExport;
    private Infragistics.Win.Misc.UltraButton m_btnPrint;
    private Infragistics.Win.Misc.UltraButton m_BtnMail;
    private Infragistics.Win.Misc.UltraButton u_btnExportHourlyExcelCSV;
    private System.Windows.Forms.LinkLabel m_LinkCSVExport;
    private System.Windows.Forms.Label u_LabelHourlySimResults;
    private System.Windows.Forms.LinkLabel u_LinkLabelSettingsExport;
    private System.Windows.Forms.Button m_BtnStartSimulation;
  }
}
