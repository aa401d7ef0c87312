/*
 * Defines a singleton context type built once by its static constructor, with empty bounds and
 * "Yes" as the initial value that state variables use when not given one.
 */
namespace QuareTix.Simulation
{
    public class YesNoDefaultYes : ContextType
    {
        private static readonly YesNoDefaultYes instance;

        private YesNoDefaultYes()
        {
            name = "YesNoDefaultYes";
            unit = "NR";
            minValue = "";
            maxValue = "";
            initialValue = "Yes";
        }

        public static YesNoDefaultYes Instance
        {
            get { return instance; }
        }

        static YesNoDefaultYes()
        {
            instance = new YesNoDefaultYes();
        }
    }
}
