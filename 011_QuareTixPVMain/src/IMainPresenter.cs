/*
 * Declares the main window presenter. It receives workflow navigation callbacks through write-only
 * delegate properties. It loads pages, opens or creates projects, checks for updates, saves the
 * database and switches the cursor between waiting and default.
 */
using System.Windows.Forms;

namespace QuareTix.PV.Main
{
	public interface IMainPresenter
	{
		WorkflowManager.GoToPageEvent GoToSelectedItem
		{
			set;
		}

		WorkflowManager.GoToFixPageEvent GoToNextPage
		{
			set;
		}

		WorkflowManager.GoToFixPageEvent GoToPreviousPage
		{
			set;
		}

		WorkflowManager.NewProjectPagesEvent SetPagesForProjectType
		{
			set;
		}

		WorkflowManager.ResetPagesEvent ResetPagesForTranslation
		{
			set;
		}

		void LoadPage(WorkflowManager.Page mainPage);

		void OpenFixProject(string fileName);

		void OpenProject();

		void NewProject();

		void TestForUpdate();

		void SaveDb();

		void SetCursorWaiting();

		void SetCursorDefault();
	}
}
