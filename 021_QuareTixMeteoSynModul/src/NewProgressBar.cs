/*
 * A progress bar that paints itself with a fill colour the caller picks.
 */
namespace QuareTix.MeteoSynModul
{
	using System.Drawing;
	using System.Windows.Forms;

	public class NewProgressBar : ProgressBar
	{
		Color _brushColor;

		public NewProgressBar()
		{
			// Without UserPaint the control draws natively and OnPaint below would not run.
			SetStyle( ControlStyles.UserPaint, true );
		}

		public Color BrushColor
		{
			set
			{
				_brushColor = value;
			}
		}

		protected override void OnPaint( PaintEventArgs e )
		{
			Rectangle rec = ClientRectangle;
			// Fill width is the Value/Maximum share of the client width minus 4. Example: width
			// 204, Value 500, Maximum 1000 gives 102 - 4 = 98.
			rec.Width = (int)( rec.Width * ( (double) Value / (double) Maximum ) ) - 4;
			if ( ProgressBarRenderer.IsSupported )
			{
				ProgressBarRenderer.DrawHorizontalBar( e.Graphics, ClientRectangle );
			}
			rec.Height = rec.Height - 4;
			using ( var b = new SolidBrush( _brushColor ) )
			{
				// The fill is inset 2 px on the left and top, matching the 4 px taken off width
				// and height.
				e.Graphics.FillRectangle( b, 2, 2, rec.Width, rec.Height );
			}
		}
	}
}
