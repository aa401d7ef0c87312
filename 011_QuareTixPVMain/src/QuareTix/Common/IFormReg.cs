/*
 * Declares a form contract with methods to show and close its dialog.
 */
namespace QuareTix.Common
{
	public interface IFormReg
	{
		void CloseDlg();

		void ShowDlg();
	}
}
