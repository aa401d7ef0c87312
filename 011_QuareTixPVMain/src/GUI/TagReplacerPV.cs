using System.Drawing;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Names used when texts are drawn into pictures (uc3DVisualization): NoConvert is the font
    /// family for texts that are drawn as they are.
    /// </summary>
    public class TagReplacerPV
    {
        private static readonly TagReplacerPV instance = new TagReplacerPV();

        public static TagReplacerPV Instance
        {
            get { return instance; }
        }

        public string NoConvert
        {
            get { return SystemFonts.DefaultFont.FontFamily.Name; }
        }
    }
}
