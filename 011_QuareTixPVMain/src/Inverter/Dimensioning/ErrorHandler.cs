namespace QuareTix.PV.Main.Inverter.Dimensioning
{
    /// <summary>
    /// Keeps the rating of the last automatic dimensioning run (null before a run has rated
    /// anything), read back as the quality scale of the result list.
    /// </summary>
    class ErrorHandler
    {
        private static ErrorHandler _instance;

        public static ErrorHandler Instance
        {
            get { return _instance ?? (_instance = new ErrorHandler()); }
        }

        public PunkteAnlagenWr LastError { get; set; }
    }
}
