/*
 * Pairs a screenshot's description with the path of its image file.
 */
namespace QuareTix.PV.Main.Visual3D
{
    public class ScreenShot
    {
        public string Description;

        public string FilePath;
    }
}
