namespace QuareTix.Simulation
{
    /// <summary>
    /// Singleton descriptor for a tolerance that has no unit and cannot be negative. It has no
    /// maximum and starts at 1.
    /// </summary>
    public class ToleranzContext : ContextType
    {
        // Static members are 'eagerly initialized', that is, 
        // immediately when class is loaded for the first time.
        // .NET guarantees thread safety for static initialization
        private static readonly ToleranzContext instance = new ToleranzContext();

        private ToleranzContext()
        {
            name = "Toleranz";
            unit = "";
            minValue = "0";
            maxValue = "";
            initialValue = "1";
        }

        public static ToleranzContext Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
