/*
 * Runs a long action on a BackgroundWorker while a modal progress view is shown, and passes
 * throttled progress to that view. ExecuteTariffPanel starts the worker and then blocks in
 * ShowDialog, while DoWork invokes ActionToCall. ProgressHandler stores a percent and a day count
 * in fields and calls ReportProgress, so the ProgressChanged handler pushes them to the view. When
 * the action ends, RunWorkerCompleted keeps any exception and closes the view, which returns
 * control to ExecuteTariffPanel so it can rethrow it. If ActionToCall is null, the worker finishes
 * at once and the dialog closes.
 */
using System;
using System.ComponentModel;
using System.Threading;
using QuareTix.Common;
using QuareTix.PV.Main.GUI._Views;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.GUI._Presenters
{
   internal class TariffPanelPresenter
   {
      private const int c_maxDaysInYear = 365;
      /// <summary>
      /// Used as the progress bar's maximum, so percent values reaching the view are on a 0 to 1000
      /// scale.
      /// </summary>
      private const int c_size = 1000;
      private readonly ITariffPanelView m_view;
      private BackgroundWorker m_backgroundWorker;
      /// <summary>
      /// ProgressHandler writes this on the worker's thread and the ProgressChanged handler reads
      /// it. It holds the last value passed on and starts at 0.
      /// </summary>
      private int m_percent;
      private string m_message;
      private Exception m_error;
      #region ActionToCall
      public Action ActionToCall;
      private Action m_TimeIsUp;
      public Action TimeIsUp { get { return m_TimeIsUp; } set { m_TimeIsUp = value; } }
      #endregion

      public TariffPanelPresenter(ITariffPanelView view)
      {
         // Set the View
         m_view = view;

         // Have the View reference this instance of the Presenter
         m_view.Presenter = this;

         // Initialize View with default data
         LoadTariffPanelData();

         // Subscribe to events
         SetupBackgroundWorker();
      }


      private void LoadTariffPanelData()
      {
         // Initialize progress
         m_percent = 0;
         m_message = Resources.RS_StartMessage;

         // Set the view
         m_view.Initialize(m_message, c_size);
      }

      private void SetupBackgroundWorker()
      {
         // init background worker
         m_backgroundWorker = new BackgroundWorker { WorkerReportsProgress = true, WorkerSupportsCancellation = true };
         m_backgroundWorker.DoWork += m_bgWorker_DoWork;
         m_backgroundWorker.ProgressChanged += m_bgWorker_ProgressChanged;
         m_backgroundWorker.RunWorkerCompleted += m_bgWorker_RunWorkerCompleted;
      }

      private void m_bgWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
      {
         m_view.SetProgress(m_percent, m_message);
      }


      public void ExecuteTariffPanel()
      {
         m_backgroundWorker.RunWorkerAsync();
         m_view.ShowDialog();
         // ShowDialog returns once RunWorkerCompleted closes the view, so a failure inside
         // ActionToCall surfaces here, wrapped with its message.
         if (m_error != null)
            throw new InvalidOperationException(m_error.Message, m_error);
      }

      private void m_bgWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
      {
         m_error = e.Error;
         Thread.Sleep(10);
         m_view.Close();
      }

      public void m_bgWorker_DoWork(object sender, DoWorkEventArgs e)
      {
         // Do tariffSimulation to prevent setting the app to "Not Responding" status
         if (ActionToCall != null)
            ActionToCall();
      }

      public void ProgressHandler(int percent, string message)
      {
         // Throttles updates: with m_percent at 10, a call with 12 is dropped and a call with 13
         // is passed on.
         if (percent < m_percent + 3)
            return;

         m_percent = percent;
         // a year has 365 days
         m_message = Math.Min(message.ToInt(), c_maxDaysInYear).ToString();
         // Both arguments are ignored; the call only raises ProgressChanged, which reads m_percent
         // and m_message.
         m_backgroundWorker.ReportProgress(0, 0);
      }

      public void CancelProgressHandler()
      {
         TimeIsUp();
         // CancelAsync only sets the worker's CancellationPending flag.
         m_backgroundWorker.CancelAsync();
      }
   }
}
