using System;
using System.Globalization;
using QuareTix.Simulation.ObjectInterface;

namespace QuareTix.Simulation
{
    /// <summary>
    /// Untyped base of the parameters of a component or subcomponent; each registers itself with
    /// its owner on construction.
    /// </summary>
    public abstract class Parameter : IParameter
    {
        protected ContextType contextType;
        private readonly string name;

        protected Parameter(Component c, string n)
        {
            name = n;
            c.Parameters.Add(this);
        }

        protected Parameter(SubComponent sc, string n)
        {
            name = n;
            sc.Parameters.Add(this);
        }

        public string Name { get { return name; } }
        public string ValueString { get { return ValueAsString(); } }
        public ContextType Context { get { return contextType; } }

        public abstract void SetValueFromString(string textValue);

        /// <summary>
        /// Converts a value text with the invariant culture. Yes/no values are also written "0"/"1"
        /// and "No"/"Yes" (the YesNo contexts' initial values, the plant builder's flags), which a
        /// bool takes as well; a whole-number parameter rounds a decimal text.
        /// </summary>
        protected static T FromText<T>(string text)
        {
            if (typeof(T) == typeof(bool) && (text == "0" || text == "1" || text == "No" || text == "Yes"))
                return (T)(object)(text == "1" || text == "Yes");
            try
            {
                return (T)Convert.ChangeType(text, typeof(T), CultureInfo.InvariantCulture);
            }
            catch (FormatException)
            {
                double number;
                if (typeof(T).IsPrimitive && typeof(T) != typeof(bool) && typeof(T) != typeof(char)
                    && double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out number))
                    return (T)Convert.ChangeType(Math.Round(number), typeof(T), CultureInfo.InvariantCulture);
                throw;
            }
        }

        /// <summary>
        /// The start value from a context's initial text. Contexts are shared by parameters of
        /// several types, so a text that this type cannot take (TimeContext's date for a series of
        /// seconds) starts the parameter at default(T).
        /// </summary>
        protected static T InitialValueAs<T>(string initialText)
        {
            try
            {
                return FromText<T>(initialText);
            }
            catch (FormatException)
            {
                return default(T);
            }
        }

        protected static T InitialValueAs<T>(ContextType context)
        {
            return InitialValueAs<T>(context.InitialValue);
        }
        protected internal abstract string ValueAsString();
    }
}
