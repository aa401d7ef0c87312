/*
 * Declares a host view whose OK button can be enabled or disabled.
 */
namespace QuareTix.PV.Main.GUI.Forms
{
	public interface IHostView
	{
		void SetButtonOk(bool IsEnabled);
	}
}
