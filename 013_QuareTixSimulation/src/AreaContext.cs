namespace QuareTix.Simulation
{
    /// <summary>
    /// Singleton descriptor for area in m², which cannot be negative, has no maximum and starts at
    /// one square metre.
    /// </summary>
    public class AreaContext : ContextType
    {
        // Static members are 'eagerly initialized', that is, 
        // immediately when class is loaded for the first time.
        // .NET guarantees thread safety for static initialization
        private static readonly AreaContext instance = new AreaContext();

        private AreaContext()
        {
            name = "Fläche";
            unit = "m²";
            minValue = "0";
            maxValue = "";
            initialValue = "1";
        }

        public static AreaContext Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
