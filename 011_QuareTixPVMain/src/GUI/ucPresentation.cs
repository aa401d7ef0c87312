/*
 * Page offering the project report and an export of hourly simulation results to CSV. LoadPage
 * must run before any handler: it creates the presenter only when the model holds a result string,
 * and it enables or hides the report and export controls to match. Export options live in a field
 * that LoadPage resets, the settings link replaces, and the export button passes to the results
 * writer.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using QuareTix.PV.Main.Presentation;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.Simulation;
using QuareTix.PV.Main.WorkflowManager;
using Infragistics.Win.Misc;
using QuareTix.PV.Main.Model.Serialization;
using QuareTix.PV.Main.Model.Simulation;
using System.Drawing;

namespace QuareTix.PV.Main.GUI
{
  public partial class ucPresentation : Page
  {
    /// <summary>
    /// Null when LoadPage found no results. The handlers that use it are reached only through
    /// controls that LoadPage then disables or hides.
    /// </summary>
    private PresentationPresenter PresentationPresenter;

    private ExportOptions my_export_options;

    public ucPresentation( string caption )
      : base( caption )
    {
      InitializeComponent();
    }

    public override void LoadPage()
    {
      base.LoadPage();
      m_btnDesigner.Visible = false;
      m_LinkCSVExport.Visible = false;
      m_btnPrint.Appearance.Image = Images.projektbericht;

      // The CSV export group depends only on the feature setting, whether or not results exist.
      u_GroupBoxCsvExport.Visible = FeatureSettings.Inst.WithCsvExport;

      // Fresh defaults on each page load, so options chosen on an earlier visit are discarded.
      my_export_options = new ExportOptions();
      
      var model = ModelClass.Instance;
      var result = model.Result;
      var res = result.SimulationResults;

      var first = m_btnPrint;
      var second = u_btnExportHourlyExcelCSV;

      int height;
      // All three report and export buttons get a fixed height of 26.
      second.Height = height = first.Height = height = m_BtnMail.Height = height = 26;
      
      // A null or empty ModelString means no simulation results are available.
      var IsResultsExist = false == string.IsNullOrEmpty( res.ModelString );
      m_btnPrint.Enabled = IsResultsExist;
      m_BtnMail.Enabled = IsResultsExist;
      PresentationPresenter = IsResultsExist ? new PresentationPresenter() : null;

      // The report settings link follows the report button's enabled state.
      m_LabelPrintReportSettings.Enabled = m_btnPrint.Enabled;
      // Export needs the hourly results file on disk. When the file is missing, the hint label and
      // a simulation button are shown instead of the export settings link.
      u_btnExportHourlyExcelCSV.Enabled = File.Exists( ConfigInfo.SimResultsHourlyPath );
      
      u_LabelHourlySimResults.Text = Resources.RS_HourlySimResults;
      u_LabelHourlySimResults.Visible = !u_btnExportHourlyExcelCSV.Enabled;
      u_LinkLabelSettingsExport.Visible = u_btnExportHourlyExcelCSV.Enabled;
      m_BtnStartSimulation.Visible = !u_btnExportHourlyExcelCSV.Enabled;
      m_BtnStartSimulation.Text = Resources.RS_Simulation;
    }


    private void u_btnExportHourlyExcelCSV_Click( object sender, EventArgs e )
    {
      // Suggested name is the project file name without its extension, or the project title passed
      // through AdjustPath when the model has no file name.
      var name = ModelClass.Instance.FileName != null ? Path.GetFileNameWithoutExtension( ModelClass.Instance.FileName ) : Common.FileFunctions.AdjustPath( ModelClass.Instance.ProjectData.Projekttitel.Value );

      var open_dialog = FileDialogFactory.GetSaveFileDialog( Resources.RS_CSVoderAlleDateien, name );
      if( open_dialog.ShowDialog() != DialogResult.OK )
        return;

      try
      {
        // Any exception while writing becomes a message naming the chosen file, and the page stays
        // usable.
        ResultsToFileWriteController.WriteResultsToFile( open_dialog.FileName, my_export_options );
      }
      catch( Exception )
      {
        MessageBox.Show( string.Format( Resources.RS_KonnteDateiNichtSpeichern, open_dialog.FileName ) );
      }

      return;
    }

    /// <summary>
    /// Wired to m_btnPrint's Click. The button stays disabled while StartReport runs, which blocks
    /// a second click from starting another report.
    /// </summary>
    private void m_btnShowReport_Click( object sender, EventArgs e )
    {
      this.Cursor = ColorsPV.Instance.GardazoWaitCursor;
      m_btnPrint.Enabled = false;
      PresentationPresenter.StartReport( this.Parent.Handle );
      m_btnPrint.Enabled = true;
      this.Cursor = Cursors.Default;
    }

    private void m_LabelPrintReportSettings_LinkClicked( object sender, LinkLabelLinkClickedEventArgs e )
    {
      PresentationPresenter.ReportSettings();
    }

    private void m_BtnMail_Click( object sender, EventArgs e )
    {
      this.Cursor = ColorsPV.Instance.GardazoWaitCursor;
      // Wired to m_btnDesigner, which LoadPage hides, and opens the report in designer mode.
      PresentationPresenter.StartReport( this.Parent.Handle, ReportMode.Designer );
      this.Cursor = Cursors.Default;
    }

    private void m_btnPrint_Click( object sender, EventArgs e )
    {
      // Wired to m_BtnMail. A trial licence gets a message instead of the Word report.
      if( ProgramInfo.HasLicenseAndIsTrial )
      {
        var message = Resources.RS_InTestversionNichtVerfügbar;
        MessageBox.Show( message );
      }
      else
      {
        this.Cursor = ColorsPV.Instance.GardazoWaitCursor;
        PresentationPresenter.StartReport( this.Parent.Handle, ReportMode.Word );
        this.Cursor = Cursors.Default;
      }
    }

    private void m_LinkCSVExport_LinkClicked( object sender, LinkLabelLinkClickedEventArgs e )
    {
    }

    private void u_LinkLabelSettingsExport_LinkClicked( object sender, LinkLabelLinkClickedEventArgs e )
    {
      var formExportOptions = new FormExportOptions( my_export_options );
      // Options are replaced only on OK, so cancelling keeps the previous ones.
      if( DialogResult.OK == formExportOptions.ShowDialog() )
      {
        my_export_options = formExportOptions.GetOptions();
      }
      return;
    }

    private void m_BtnStartSimulation_Click( object sender, EventArgs e )
    {
      // Emptying ModelString marks results as absent, so a later LoadPage disables the report
      // controls until a new result string exists.
      ModelClass.Instance.Result.SimulationResults.ModelString = "";
      FormMain.StaticPresenter.StartSimulation();
    }
  }
}
