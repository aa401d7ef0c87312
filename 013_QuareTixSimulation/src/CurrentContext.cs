namespace QuareTix.Simulation
{
    /// <summary>
    /// Singleton descriptor for current in amperes; it has no limits and starts at 1 A.
    /// </summary>
    public class CurrentContext : ContextType
    {
        // Static members are 'eagerly initialized', that is, 
        // immediately when class is loaded for the first time.
        // .NET guarantees thread safety for static initialization
        private static readonly CurrentContext instance = new CurrentContext();

        private CurrentContext()
        {
            name = "Current";
            unit = "A";
            minValue = "";
            maxValue = "";
            initialValue = "1";
        }

        public static CurrentContext Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
