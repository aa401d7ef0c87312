/*
 * Defines a callback that takes one string, named pageName, for opening a fixed project.
 */
namespace QuareTix.PV.Main.WorkflowManager
{
	public delegate void OpenFixProjectEvent(string pageName);
}
