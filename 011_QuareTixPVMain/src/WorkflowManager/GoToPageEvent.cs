/*
 * Defines a callback that navigates to a page identified by a name string.
 */
namespace QuareTix.PV.Main.WorkflowManager
{
	public delegate void GoToPageEvent(string pageName);
}
