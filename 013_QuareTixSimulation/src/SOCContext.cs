namespace QuareTix.Simulation
{
    /// <summary>
    /// Singleton descriptor for the state of charge in percent, limited to 0 to 100 and starting
    /// fully charged at 100.
    /// </summary>
    public class SOCContext : ContextType
    {
        // Static members are 'eagerly initialized', that is, 
        // immediately when class is loaded for the first time.
        // .NET guarantees thread safety for static initialization
        private static readonly SOCContext instance = new SOCContext();

        private SOCContext()
        {
            name = "SOC";
            unit = "%";
            minValue = "0";
            maxValue = "100";
            initialValue = "100";
        }

        public static SOCContext Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
