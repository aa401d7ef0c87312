/*
 * Declares a cable page item that lays itself out from a width, an integer and an array of
 * weights, and that forwards user input.
 */
namespace QuareTix.PV.Main.GUI.UserControls
{
	public interface ICablePageItem
	{
		void GuiSchickMachen(int breite, int m, double[] gewichte);

		void RedirectUserInput(object sender);
	}
}
