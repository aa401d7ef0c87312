/*
 * Holds one named parameter value as text, with a context setting; both the name and the value
 * stay strings.
 */
namespace QuareTix.PV.Calculation.Simulation
{
    using QuareTix.Simulation;
    using QuareTix.Simulation.ObjectInterface;

    public class Parameter : IParameter
    {

        public string Value { get; set; }


        public string ValueString
        {
            get
            {
                return Value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            }
        }

        public string Name { get; set; }

        public ContextType Context { get; set; }
    
        /// <summary>
        /// Sets empty strings rather than null so ValueString has a string to return.
        /// </summary>
        public Parameter()
        {
            Name = "";
            Value = "";
        }

        public Parameter(string Name, string Value)
        {
            this.Name = Name;
            this.Value = Value;
        }
    }
}
