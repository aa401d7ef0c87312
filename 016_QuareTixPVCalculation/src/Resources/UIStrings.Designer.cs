namespace QuareTix.PV.Calculation.Resources
{
    /// <summary>
    ///   Texts of the editor lists (Resources/UIStrings.resx).
    /// </summary>
    internal class UIStrings
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("QuareTix.PV.Calculation.Resources.UIStrings", typeof(UIStrings).Assembly);
                }
                return resourceMan;
            }
        }
    }
}
