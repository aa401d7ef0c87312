/*
 * Declares an internal progress dialog view bound to a presenter. It is initialized with a task
 * name and a maximum count, takes progress updates and a title, and exposes an abort flag.
 */
using System.Windows.Forms;

namespace ProgressDialogs
{
	internal interface IProgressDialogView
	{
		ProgressDialog.ProgressPresenter Presenter
		{
			get;
			set;
		}

		bool Abort
		{
			get;
		}

		void Initialize(string taskname, int maxCount);

		void SetProgress(int progress, string progressText);

		void SetTitle(string title);

		DialogResult ShowDialog();

		void Close();
	}
}
