namespace QuareTix.Simulation
{
    /// <summary>
    /// Singleton descriptor for yes/no values, with no numeric limits and an initial value of "0".
    /// </summary>
    public class YesNo: ContextType
    {
        // Static members are 'eagerly initialized', that is, 
        // immediately when class is loaded for the first time.
        // .NET guarantees thread safety for static initialization
        private static readonly YesNo instance = new YesNo();

        private YesNo()
        {
            name = "Ja/Nein";
            unit = "(Ja/Nein)";
            minValue = "";
            maxValue = "";
            initialValue = "0";
        }

        public static YesNo Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
