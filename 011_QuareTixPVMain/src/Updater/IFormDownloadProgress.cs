/*
 * Declares a download progress form whose two handlers match the signatures of WebClient's
 * DownloadProgressChanged and DownloadFileCompleted events. It also exposes a cancel flag and
 * show, hide, close and activate calls.
 */
using System.ComponentModel;
using System.Net;
using System.Windows.Forms;

namespace QuareTix.PV.Main.Updater
{
	public interface IFormDownloadProgress
	{
		bool IsCanceled
		{
			get;
		}

		void DownloadFileCompleted(object sender, AsyncCompletedEventArgs e);

		void DownloadProgressCallback(object sender, DownloadProgressChangedEventArgs e);

		DialogResult ShowDialog();

		void Hide();

		void Close();

		void Activate();
	}
}
