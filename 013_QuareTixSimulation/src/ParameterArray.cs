using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
namespace QuareTix.Simulation
{
    /// <summary>
    /// A simple array of values to be used as the parameter to a Component.
    /// Typically this will be used to allow non-scalar parameters to be used, such as vector properties or 
    /// arrays of coefficients as thermodynamic polynomials.
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public class ParameterArray<T> : Parameter
    {
        private T[] value_;

        /// <summary>
        /// Constructs a new simple array parameter for use in a Component.
        /// This constructos allows the Parameter to optionally use a ContextType to do some unit conversion
        /// for the parameter value. 
        /// </summary>
        /// <param name="c">The component that the parameter belongs to.</param>
        /// <param name="n">The name of the parameter.</param>
        /// <param name="contendType">The ContextType to use for unit conversion.</param>
        public ParameterArray(Component c, string n, ContextType contendType)
            : base(c, n)
        {
            // Starts empty so the field is never null, even though SetValues always replaces it
            // with at least one element.
            value_ = new T[0];
            // Stores the context type and loads its semicolon-separated initial value; an empty
            // initial value gives a single default(T) entry, so Value is never empty after
            // construction.
            SetValues(contendType);
        }

        /// <summary>
        /// Constructs a new simple array parameter for use in a SubComponent.
        /// This constructos allows the Parameter to optionally use a ContextType to do some unit conversion
        /// for the parameter value. 
        /// </summary>
        /// <param name="c">The SubComponent that the parameter belongs to.</param>
        /// <param name="n">The name of the parameter.</param>
        /// <param name="contendType">The ContextType to use for unit conversion.</param>
        public ParameterArray(SubComponent c, string n, ContextType contendType)
            : base(c, n)
        {
            // Same rule as the Component constructor: start empty, then SetValues always leaves at
            // least one element.
            value_ = new T[0];
            SetValues(contendType);
        }

        /// <summary>An array parameter without a physical context (UnspecificContext).</summary>
        public ParameterArray(Component c, string n) : this(c, n, UnspecificContext.Instance) { }

        /// <summary>An array parameter of a subcomponent without a physical context (UnspecificContext).</summary>
        public ParameterArray(SubComponent c, string n) : this(c, n, UnspecificContext.Instance) { }

        /// <summary>
        /// The value of the parameter.
        /// </summary>
        public T[] Value
        {
            get
            {
                return value_;
            }
        }

        /// <summary>
        /// Returns the i'th value of the parameter.
        /// </summary>
        /// <param name="i"></param>
        /// <returns></returns>
        public T this[int i]
        {
            get
            {
                return value_[i];
            }
        }

        /// <summary>
        /// Checks if the array has fewer than 12 entries. If so, it is extend to 12 by setting the missing values to the 
        /// same value as the last entry. Uptill now this is meant to be used for parameters that can either be for
        /// monthly or a constant value.
        /// </summary>
        public void Initialise12MonthArray()
        {
            // Arrays of 12 or more are left untouched. An empty array would fail on
            // Value[Value.Length - 1], but SetValueFromString and the constructors always produce
            // at least one element.
            if (Value.Length < 12)
            {
                T[] tmp = new T[12];
                for (int i = 0; i < Value.Length; i++)
                {
                    tmp[i] = Value[i];
                }
                for (int i = Value.Length; i < 12; i++)
                {
                    // Pads with the last entry, so "3;5" becomes 3, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5,
                    // 5 and a single "4" becomes twelve 4s.
                    tmp[i] = Value[Value.Length - 1];
                }
                value_ = tmp;
            }
        }

        /// <summary>
        /// Sets the value of the array from the input string. The string will be a semi colon seperated string.
        /// </summary>
        /// <param name="textValue"></param>
        public override void SetValueFromString(string textValue)
        {
            // An empty string splits into one empty element, which Convert.ChangeType then has to
            // parse. Each element is converted as written, so "1; 2" passes " 2", including the
            // space.
            string[] tmp = textValue.Split(';');
            value_ = new T[tmp.Length];
            for (int i = 0; i < tmp.Length; i++)
            {
                // InvariantCulture keeps the decimal point as "." whatever the machine locale is,
                // so files read the same on every system.
                value_[i] = (T)(Convert.ChangeType(tmp[i], typeof(T), System.Globalization.CultureInfo.InvariantCulture));
            }
        }

        /// <summary>
        /// Returns a semi colon seperated string representing the array. This string should match that which can be used
        /// as the input into <see cref="SetValueFromString"/>.
        /// </summary>
        /// <returns></returns>
        protected internal override string ValueAsString()
        {
            StringBuilder s = new StringBuilder("");

            for (int i = 0; i < value_.Length; i++)
            {
                // Each entry is followed by "; ". The trailing separator is stripped below, so {1,
                // 2.5} becomes "1; 2.5".
                s.Append(Convert.ToString(value_[i], System.Globalization.CultureInfo.InvariantCulture) + "; ");
            }
            // The guard skips the trim for an empty array, where removing two characters would
            // throw.
            if (s.Length>0)
                s.Remove(s.Length - 2, 2);

            return s.ToString();
        }

        private void SetValues(ContextType c)
        {
            contextType = c;

            if (contextType.InitialValue != "")
            {
                string[] tmp = contextType.InitialValue.Split(';');
                // A single value takes the else branch, which converts the whole string, so both
                // branches give the same result for one entry.
                if (tmp.Length > 1)
                {
                    T[] v = new T[tmp.Length];
                    for (int i = 0; i < tmp.Length; i++)
                    {
                        v[i] = InitialValueAs<T>(tmp[i]);
                    }
                    value_ = v;
                }
                else
                    value_ = new T[] { InitialValueAs<T>(contextType.InitialValue) };
            }
            else
                value_ = new T[] { default(T) };
        }
    }
}
