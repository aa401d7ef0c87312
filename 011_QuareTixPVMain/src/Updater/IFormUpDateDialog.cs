/*
 * Declares an update dialog that takes write-only message, info and link texts, an info-only flag
 * and a help callback, and is shown modally.
 */
using QuareTix.PV.Contracts;
using System.Windows.Forms;

namespace QuareTix.PV.Main.Updater
{
	public interface IFormUpdateDialog
	{
		string UpdateTypeMessage
		{
			set;
		}

		string UpdateInfo
		{
			set;
		}

		string InfoUrl
		{
			set;
		}

		bool IsInfoDlg
		{
			set;
		}

		AlsavexShowHelp OnShowHelp
		{
			get;
			set;
		}

		DialogResult ShowDialog();
	}
}
