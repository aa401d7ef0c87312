/*
 * Defines a parameterless callback for moving to the next or previous page.
 */
namespace QuareTix.PV.Main.WorkflowManager
{
	public delegate void GoToFixPageEvent();
}
