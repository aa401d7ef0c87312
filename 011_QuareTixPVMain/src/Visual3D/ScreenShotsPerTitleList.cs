/*
 * A list of titled screenshot groups with a lookup by title.
 */
namespace QuareTix.PV.Main.Visual3D
{
    using System.Collections.Generic;

    public class ScreenShotsPerTitleList : List<ScreenShotsPerTitle>
    {
        /// <summary>
        /// Returns the first group whose title equals the argument by ordinal comparison, or null
        /// if none matches.
        /// </summary>
        public ScreenShotsPerTitle ScreenShotsForTitle(string title)
        {
            foreach (ScreenShotsPerTitle screenShotsPerTitle in this)
            {
                if (screenShotsPerTitle.Title == title)
                    return screenShotsPerTitle;
            }

            return null;
        }
    }
}
