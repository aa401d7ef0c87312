/*
 * Presenter contract to place its view on a tab and show or hide it.
 */
namespace QuareTix.MeteoSynModul
{
	using System;
	using System.Windows.Forms;

	public interface IPresenter
	{
		void SetParent( TabPage parent );

		void ShowView();

		void HideView( object s, EventArgs e );
	}
}
