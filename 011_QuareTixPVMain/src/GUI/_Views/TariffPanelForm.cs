/*
 * Modal progress dialog for a simulation counted in days, showing a bar, the day reached out of
 * 365, and the elapsed and estimated remaining time. The presenter assigns itself through the
 * Presenter property, calls Initialize to set the bar range and reset timing, and then calls
 * SetProgress for each update. The first SetProgress call after Initialize starts the clock. The
 * button hands its click to the presenter, and the dialog closes when the presenter calls
 * ITariffPanelView.Close.
 */
using System;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.GUI._Presenters;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.ProgramConfiguration;
using Infragistics.Win;
using Infragistics.Win.UltraWinProgressBar;

namespace QuareTix.PV.Main.GUI._Views
{
   /// <summary>
   /// This is the dialog to show simulation progress
   /// </summary>
   internal partial class TariffPanelForm : Form, ITariffPanelView
   {
      #region Members
      private const int c_maxDaysInYear = 365;
      private TariffPanelPresenter m_Presenter;
      /// <summary>
      /// Tick count taken at the first SetProgress call after Initialize; 0 means timing has not
      /// started.
      /// </summary>
      private int m_runs = 0;
      #endregion

      #region Initializtation
      /// <summary>
      /// Construct the dialog
      /// </summary>
      public TariffPanelForm()
      {
         InitializeComponent();
         GuiConfig.Instance.ConfigureControls(this);
         tariffPanel.BackColor = ProgramConfiguration.ColorsPV.Instance.BackGround;

         var headersAndDiagramColor = ProgramConfiguration.ColorsPV.Instance.HeadersAndDiagram;
         // A configured color of pure black is replaced by a fixed blue for the bar fill.
         if (headersAndDiagramColor.ToArgb() == System.Drawing.Color.Black.ToArgb())
         {
            headersAndDiagramColor = System.Drawing.Color.FromArgb(1, 99, 164);  //#0163A4
         }

         var cc = 70;
         // Lightens each channel by cc and clamps it at 255 to get the gradient's end color, so
         // the fallback blue (1, 99, 164) becomes (71, 169, 234).
         var colorEndOfGradient = System.Drawing.Color.FromArgb(System.Math.Min(headersAndDiagramColor.R + cc, 255), System.Math.Min(headersAndDiagramColor.G + cc, 255), System.Math.Min(headersAndDiagramColor.B + cc, 255));
         progress.FillAppearance.BackColor = headersAndDiagramColor;
         progress.FillAppearance.ForeColor = headersAndDiagramColor;
         progress.FillAppearance.BackColor2 = colorEndOfGradient;

         progress.Appearance.BackColor = ProgramConfiguration.ColorsPV.Instance.BackGround;
         progress.Appearance.BorderColor = ProgramConfiguration.ColorsPV.Instance.BorderColor;
         progress.Appearance.ForeColor = ProgramConfiguration.ColorsPV.Instance.BackGround;

         Abort = false;
      }

      public void Initialize(String message, int size)
      {
         progress.Minimum = 0;
         progress.Maximum = size;
         labelProgress.Text = String.Format(Resources.RS_TagXvonY, 0, c_maxDaysInYear);
         m_runs = 0;
         // Moves the three value labels to 20 pixels past the right edge of the simulation date
         // description label, so they line up in one column.
         var labelX = labelSimulationDateDescription.Location.X + labelSimulationDateDescription.Width;
         labelProgress.Location = new System.Drawing.Point(labelX + 20, labelProgress.Location.Y);
         labelRemainingTime.Location = new System.Drawing.Point(labelX + 20, labelRemainingTime.Location.Y);
         labelElapsedTime.Location = new System.Drawing.Point(labelX + 20, labelElapsedTime.Location.Y);
      }
      #endregion

      #region Display progress of background process
      /// <summary>
      /// Set progress ive current percentage and message
      /// </summary>
      /// <param name="percent">progress value</param>
      /// <param name="message">number of days completed as string</param>
      public void SetProgress(int percent, String message)
      {
         // The first update only records the start tick, so its elapsed time is 0.
         if (m_runs == 0)
            m_runs = System.Environment.TickCount;

         int elapsed = System.Environment.TickCount - m_runs;
         // Extrapolates the total run time from the share of 365 days done. At 30000 ms elapsed
         // and day 73, ratio is 0.2 and total is 150 s, so remain is 120 s, shown as 2 min 0 s.
         double ratio = System.Convert.ToDouble(message) / c_maxDaysInYear;
         int total = (int)(elapsed / ratio) / 1000;
         int totalMin = total / 60;
         int totalSec = total % 60;
         int remain = total - elapsed / 1000;
         int remainMin = remain / 60;
         int remainSec = remain % 60;

         // Steps the value one above the target and back down so the bar repaints; the step is
         // clamped to the bar's range.
         progress.Value = System.Math.Min(percent + 1, progress.Maximum); // works with this trick .... 
         progress.Value = System.Math.Max(percent - 1, progress.Minimum);
         progress.Value = percent;

         labelProgress.Text = String.Format(Resources.RS_TagXvonY, message, c_maxDaysInYear);
         // Minutes are shown only when the value is at least one full minute.
         var min = (elapsed / 60000 > 0 ? elapsed / 60000 + Resources.RS_tariffPanelPresenter_Minute : "");
         labelElapsedTime.Text = min + (elapsed / 1000) % 60 + "s";
         // Remaining minutes are left out when fewer than one, so 45 s left shows only the
         // seconds.
         var remMin = (remainMin > 0 ? remainMin + Resources.RS_tariffPanelPresenter_Minute : "");
         labelRemainingTime.Text = remMin + remainSec + "s";
      }
      #endregion

      #region Members of ITariffPanelView interface
      void ITariffPanelView.Close()
      {
         Close();
      }

      /// <summary>
      /// Returns only after ITariffPanelView.Close is called, which keeps the presenter's
      /// ExecuteTariffPanel waiting here while the worker runs.
      /// </summary>
      DialogResult ITariffPanelView.ShowDialog()
      {
         return ShowDialog();
      }

      /// <summary>
      /// View referencing our controlling presenter
      /// </summary>
      public TariffPanelPresenter Presenter
      {
         get { return m_Presenter; }
         set { m_Presenter = value; }
      }

      /// <summary>
      /// User abort simulation
      /// </summary>
      public bool Abort{ get; private set; }
      #endregion

      #region Handling of Events
      /// <summary>
      /// Abort was clicked
      /// </summary>
      /// <param name="sender"></param>
      /// <param name="e"></param>
      private void button1_Click(object sender, EventArgs e)
      {
         // The presenter runs its TimeIsUp callback and then asks the worker to cancel.
         Presenter.CancelProgressHandler();
      }

      public void SetTitle(string title)
      {
         this.Text = title;
      }
      #endregion
   }
}
