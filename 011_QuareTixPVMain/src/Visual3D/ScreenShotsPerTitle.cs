/*
 * Groups screenshots under one title, starting with an empty list so entries can be added right
 * away.
 */
namespace QuareTix.PV.Main.Visual3D
{
    using System.Collections.Generic;

    public class ScreenShotsPerTitle
    {
        public string Title;

        public List<ScreenShot> ScreenShots;

        #region Constructors and Destructors

        public ScreenShotsPerTitle()
        {
            ScreenShots = new List<ScreenShot>();
        }

        #endregion
    }
}
