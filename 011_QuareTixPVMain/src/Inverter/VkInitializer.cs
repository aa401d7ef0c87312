namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Puts wiring criteria back to their defaults: the default maximum number of inverter
    /// types, free MPP trackers allowed, trackers not filled to the maximum.
    /// </summary>
    static class VkInitializer
    {
        public static void Initialize(VerschaltungsKriterien kriterien)
        {
            kriterien.AnzahlWRTypen = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.AnzahlWRTypen);
            kriterien.IsFreeMPP = true;
            kriterien.IsMaxBelegen = false;
        }
    }
}
