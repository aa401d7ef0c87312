/*
 * Declares the workflow button panel. It receives next, previous and selected-item navigation
 * callbacks. It activates, arranges, enables or hides buttons by string id and sets the state of
 * the back and next buttons.
 */
namespace QuareTix.PV.Main.WorkflowManager
{
	public interface IUcBtnPanel
	{
		GoToFixPageEvent GoToNextPage
		{
			set;
		}

		GoToFixPageEvent GoToPreviousPage
		{
			set;
		}

		GoToPageEvent GoToSelectedItem
		{
			set;
		}

		void ActivateButton(string id);

		void ArrangeButtons();

		void SetButtonEnabled(string id, bool isEnabled);

		void SetButtonVisibility(string id, bool isVisible);

		void SetStatusBtnBack(bool isEnabled);

		void SetStatusBtnNext(bool isEnabled);
	}
}
