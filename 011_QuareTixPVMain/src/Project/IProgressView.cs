/*
 * Declares a modal progress view that can be shown and closed.
 */
using System.Windows.Forms;

namespace QuareTix.PV.Main.Project
{
	public interface IProgressView
	{
		DialogResult ShowDialog();

		void Close();
	}
}
