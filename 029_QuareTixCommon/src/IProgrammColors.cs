using System.Drawing;

namespace QuareTix.Common
{
    /// <summary>The program's colour scheme, read by the shared forms.</summary>
    public interface IProgrammColors
    {
        Color Hints { get; }
        Color BordersMainMenuFonts { get; }
        Color BottomPanelsBordersToolBars { get; }
        Color BackGround { get; }
        Color HeadersAndDiagram { get; }
        Color RedFont { get; }
    }
}
