/*
 * A menu renderer that uses the ColorsPV palette. A selected item gets a filled highlight, a gray
 * border and black text. Any other item gets the base rendering.
 */
using System.Drawing;
using System.Windows.Forms;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.GUI {
  public class GardazoRenderer : ToolStripProfessionalRenderer {
    protected override void OnRenderMenuItemBackground(ToolStripItemRenderEventArgs e) {
      if(!e.Item.Selected) {
        // Only top-level items that are not pressed get the main menu color.
        if(e.Item.OwnerItem == null)
          if(!e.Item.Pressed)
            e.Item.ForeColor = ColorsPV.Instance.MainMenuForeColor;
         
        base.OnRenderMenuItemBackground(e);
        return;
      }

      var rc = new Rectangle(Point.Empty, e.Item.Size);
      using(var brush = new SolidBrush(ColorsPV.Instance.Selection))
        e.Graphics.FillRectangle(brush, rc);
      e.Graphics.DrawRectangle(Pens.DimGray, 1, 0, rc.Width - 2, rc.Height - 1);
      e.Item.ForeColor = Color.Black;
    }
  }
}
