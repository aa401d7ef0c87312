namespace QuareTix.Simulation
{
    public class CP: ContextType
    {
        // Static members are 'eagerly initialized', that is, 
        // immediately when class is loaded for the first time.
        // .NET guarantees thread safety for static initialization
        private static readonly CP instance = new CP();

        private CP()
        {
            name = "Ladeprofil";
            unit = "A/3600s";
            minValue = "";
            maxValue = "";
            // The initial value is a comma- and semicolon-separated list, not a single number, so
            // code that reads it must not parse it as one double.
            initialValue = "0,0,1;1,0,-1";
        }

        public static CP Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
