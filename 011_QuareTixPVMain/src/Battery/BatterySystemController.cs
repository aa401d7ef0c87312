namespace QuareTix.PV.Main.Battery
{
    /// <summary>
    /// Default charge management of a battery system: the state-of-charge thresholds of the
    /// battery and the charge phase durations and cycles of the system, as the value factory
    /// defines them.
    /// </summary>
    public static class BatterySystemController
    {
        /// <summary>State-of-charge limits and phase thresholds back to their defaults.</summary>
        public static void UpdateConfigByChemistry(BatterySystemModel model)
        {
            model.MaxSoc = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.MaxSoc);
            model.MinSoc = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.MinSoc);
            model.SocMin = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocMin);
            model.SocBoostStart = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocBoostStart);
            model.SocBoostEnd = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocBoostEnd);
            model.SocFloatStart = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocFloatStart);
            model.SocFullEnd = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocFullEnd);
            model.SocEqualEnd = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocEqualEnd);
        }

        /// <summary>The whole charge management (thresholds, durations, cycles) back to its defaults.</summary>
        public static void UpdateConfigBySystems(BatterySystemModel model)
        {
            UpdateConfigByChemistry(model);
            model.BoostDuration = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.DauerBoost);
            model.DurationFull = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.DauerFull);
            model.DurationEqualisation = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.DauerEqualisation);
            model.CycleFull = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.ZyklusFull);
            model.CycleEqualisation = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.ZyklusEqualisation);
        }
    }
}
