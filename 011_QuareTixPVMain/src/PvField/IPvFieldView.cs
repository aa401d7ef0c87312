/*
 * Declares the PV field view, which hosts a fast selection control and refreshes its data, text,
 * page and status.
 */
using System.Windows.Forms;

namespace QuareTix.PV.Main.PvField
{
	public interface IPvFieldView
	{
		Control FastSelctionHost
		{
			get;
			set;
		}

		void RefreshData();

		void SetInformationText();

		void CheckIfRoofAndLoad();

		void RefreshPage();

		void UpdateStatus();
	}
}
