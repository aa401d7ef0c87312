namespace QuareTix.PV.Main
{
    /// <summary>
    /// String resources grouped by subject that the wiring header box formats (imbalanced load, quality
    /// bar). The texts are in Properties/Resources.resx under the member names.
    /// </summary>
    public static class SR
    {
        public static class Global
        {
            public static string Schieflast => Properties.Resources.ResourceManager.GetString(nameof(Schieflast), Properties.Resources.Culture);
        }

        public static class FingerKalkulation
        {
            public static string ObereGrenzebenchme => Properties.Resources.ResourceManager.GetString(nameof(ObereGrenzebenchme), Properties.Resources.Culture);
        }
    }
}
