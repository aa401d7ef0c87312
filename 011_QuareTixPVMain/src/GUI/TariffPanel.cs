using System.Windows.Forms;

namespace QuareTix.PV.Main.GUI
{
   /// <summary>
   /// Panel that draws a one-pixel solid border on all four sides in the configured border color.
   /// </summary>
   public class TariffPanel : Panel
   {
      protected override void OnPaint(PaintEventArgs e)
      {
         base.OnPaint(e);

         int borderRadius = 1;
         var borderColor = ProgramConfiguration.ColorsPV.Instance.BorderColor;
         // Draws around the client rectangle, so during a partial repaint the border still follows the
         // panel edge.
         ControlPaint.DrawBorder(e.Graphics, ClientRectangle, borderColor, borderRadius, ButtonBorderStyle.Solid, borderColor, borderRadius, ButtonBorderStyle.Solid, borderColor, borderRadius, ButtonBorderStyle.Solid, borderColor, borderRadius, ButtonBorderStyle.Solid);
      }
   }
}
