using System;
using System.Threading;
using System.Windows.Forms;

namespace ProgressDialogs
{
	/// <summary>
	/// Progress dialog: its presenter runs a job on a worker thread while the view
	/// (IProgressDialogView) is shown modally, passes progress to the view, stops the job when
	/// the view is aborted and closes the view when the job ends.
	/// </summary>
	internal class ProgressDialog
	{
		internal class ProgressPresenter
		{
			protected readonly IProgressDialogView View;
			private Action job;
			private Action stopJob;
			private Exception jobError;

			public ProgressPresenter(IProgressDialogView view)
			{
				View = view;
				View.Presenter = this;
			}

			protected void SetJob(Action job)
			{
				this.job = job;
			}

			protected void SetStopJob(Action stopJob)
			{
				this.stopJob = stopJob;
			}

			/// <summary>
			/// Runs the job and shows the view until it ends; an error of the job is thrown here.
			/// </summary>
			public void Start()
			{
				jobError = null;
				var worker = new Thread(RunJob) { IsBackground = true };
				worker.Start();
				View.ShowDialog();
				worker.Join();
				if (jobError != null)
				{
					throw new InvalidOperationException(jobError.Message, jobError);
				}
			}

			/// <summary>Called by the view when the user aborts.</summary>
			public void Abort()
			{
				if (stopJob != null)
				{
					stopJob();
				}
			}

			protected void ReportProgress(int progress, string progressText)
			{
				View.SetProgress(progress, progressText);
			}

			private void RunJob()
			{
				try
				{
					if (job != null)
					{
						job();
					}
				}
				catch (Exception ex)
				{
					jobError = ex;
				}
				finally
				{
					View.Close();
				}
			}
		}
	}
}
