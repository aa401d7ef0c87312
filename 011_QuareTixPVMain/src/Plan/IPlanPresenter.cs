/*
 * Declares a plan presenter whose frame, legend, plan kind and bitmap height settings shape the
 * drawing. It paints that drawing as a bitmap or exports it to DXF or bitmap files.
 */
using System.Drawing;

namespace QuareTix.PV.Main.Plan
{
	public interface IPlanPresenter
	{
		bool MitZeichungsrahmen
		{
			get;
			set;
		}

		PlanArt PlanAusfuehrung
		{
			get;
			set;
		}

		bool MitLegende
		{
			get;
			set;
		}

		float HeightBitmap
		{
			get;
			set;
		}

		Bitmap PaintSchaltplan();

		void PaintElements(float width);

		void ExportToDxf(string dxfFileName);

		void ExportToBitmap(string bmpFileName);
	}
}
