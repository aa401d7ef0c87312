namespace QuareTix.Simulation
{
    /// <summary>
    /// Singleton descriptor for voltage in volts, with no limits and a default initial value of 300
    /// V.
    /// </summary>
    public class VoltageContext : ContextType
    {
        // Static members are 'eagerly initialized', that is, 
        // immediately when class is loaded for the first time.
        // .NET guarantees thread safety for static initialization
        private static readonly VoltageContext instance = new VoltageContext();

        private VoltageContext()
        {
            name = "Spannung";
            unit = "V";
            minValue = "";
            maxValue = "";
            initialValue = "300";
        }

        public static VoltageContext Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
