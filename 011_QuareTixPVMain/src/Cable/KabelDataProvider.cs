namespace QuareTix.PV.Main.Cable
{
    /// <summary>
    /// Hands the cable page the cables to calculate, built anew from the current project's
    /// inverter systems on each call.
    /// </summary>
    internal class KabelDataProvider
    {
        private static KabelDataProvider _instance;

        public static KabelDataProvider Instance
        {
            get { return _instance ?? (_instance = new KabelDataProvider()); }
        }

        public KabelToCalculate GetKabelToCalculate()
        {
            return KabelToCalculateFactory.Create();
        }
    }
}
