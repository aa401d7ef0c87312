/*
 * Declares the main window view, which holds the current page control and a status observer, loads
 * and unloads pages, and sets the form text.
 */
using QuareTix.PV.Contracts;
using System.Windows.Forms;

namespace QuareTix.PV.Main
{
	public interface IMainView
	{
		Control M_CurrentView
		{
			get;
			set;
		}

		IUpdateStatus StatusObserver
		{
			get;
			set;
		}

		void LoadPage(WorkflowManager.Page c);

		void UnLoadPage();

		void SetMainFormText();
	}
}
