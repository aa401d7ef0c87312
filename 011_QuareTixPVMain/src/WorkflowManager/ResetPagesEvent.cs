/*
 * Defines a callback that takes a status observer; it is the type of IMainPresenter's hook for
 * resetting pages on translation.
 */
using QuareTix.PV.Contracts;

namespace QuareTix.PV.Main.WorkflowManager
{
	public delegate void ResetPagesEvent(IUpdateStatus obsStatus);
}
