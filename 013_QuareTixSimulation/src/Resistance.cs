namespace QuareTix.Simulation
{
    /// <summary>
    /// Singleton descriptor for resistance in ohms with no limits. Its initial value is very large,
    /// 100000000.
    /// </summary>
    public class Resistance : ContextType
    {
        // Static members are 'eagerly initialized', that is, 
        // immediately when class is loaded for the first time.
        // .NET guarantees thread safety for static initialization
        private static readonly Resistance instance = new Resistance();

        private Resistance()
        {
            name = "Widerstand";
            unit = "Ohm";
            minValue = "";
            maxValue = "";
            initialValue = "100000000";
        }

        public static Resistance Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
