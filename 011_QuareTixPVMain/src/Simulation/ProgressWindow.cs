/*
 * Shows a fixed-size dialog whose bar, label and title are changed only through OnUiThread, so the
 * worker thread can report progress. Closing by the user or the Cancel button does not close the
 * form: it sets Abort and passes the abort to Presenter. Only this class's Close sets
 * closeRequested, which lets the form really close. A Close that comes before the window is
 * visible is carried out by the Shown handler.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ProgressDialogs;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Modal progress window of a simulation run: a progress bar in per mille, the simulated day
    /// and an abort button. Its methods may be called from the worker thread.
    /// </summary>
    internal class ProgressWindow : Form, IProgressDialogView
    {
        private readonly ProgressBar progressBar;
        private readonly Label labelProgress;
        private readonly Button buttonAbort;
        private bool closeRequested;

        public ProgressWindow()
        {
            // Maximum 1000 fits progress given in per mille; Initialize can replace it.
            progressBar = new ProgressBar { Location = new Point(12, 12), Size = new Size(360, 23), Minimum = 0, Maximum = 1000 };
            labelProgress = new Label { Location = new Point(12, 44), Size = new Size(360, 20) };
            buttonAbort = new Button { Location = new Point(297, 70), Size = new Size(75, 23), Text = "Cancel" };
            buttonAbort.Click += (s, e) => OnAbort();
            Controls.AddRange(new Control[] { progressBar, labelProgress, buttonAbort });
            ClientSize = new Size(384, 105);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = Resources.RS_Simulation;
            // Close before the window appears only sets closeRequested because Visible is false,
            // so the window closes as soon as it is shown.
            Shown += (s, e) => { if (closeRequested) base.Close(); };
        }

        public ProgressDialog.ProgressPresenter Presenter { get; set; }

        public bool Abort { get; private set; }

        public void Initialize(string taskname, int maxCount)
        {
            OnUiThread(() =>
            {
                Text = taskname;
                progressBar.Maximum = maxCount;
            });
        }

        public void SetProgress(int progress, string progressText)
        {
            OnUiThread(() =>
            {
                // ProgressBar.Value throws outside Minimum..Maximum, so the value is clamped
                // first: 1200 with Maximum 1000 becomes 1000, and -5 becomes 0.
                progressBar.Value = Math.Max(progressBar.Minimum, Math.Min(progressBar.Maximum, progress));
                labelProgress.Text = progressText;
            });
        }

        public void SetTitle(string title)
        {
            OnUiThread(() => Text = title);
        }

        /// <summary>Closes the window, also when called before it is shown or from another thread.</summary>
        public new void Close()
        {
            closeRequested = true;
            // closeRequested must be set before base.Close so that OnFormClosing lets this close
            // through instead of treating it as an abort.
            OnUiThread(() => { if (Visible) base.Close(); });
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Closing by the user aborts the run; the window goes when the run has stopped.
            if (!closeRequested)
            {
                // Keeps the window open, so it disappears only when the run has stopped and Close
                // is called.
                e.Cancel = true;
                OnAbort();
            }
            base.OnFormClosing(e);
        }

        private void OnAbort()
        {
            Abort = true;
            // Disables the button so it cannot be clicked again; the presenter decides how the run
            // stops.
            buttonAbort.Enabled = false;
            if (Presenter != null)
            {
                Presenter.Abort();
            }
        }

        private void OnUiThread(Action action)
        {
            // Calls from another thread are queued on the UI thread with BeginInvoke and do not
            // wait for it.
            if (IsHandleCreated && InvokeRequired)
            {
                BeginInvoke(action);
            }
            else if (!InvokeRequired)
            {
                // Runs at once on the UI thread; before the handle exists InvokeRequired is false,
                // so the action runs directly on the calling thread.
                action();
            }
        }
    }
}
