using System;
using System.Linq;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;

namespace QuareTix.Simulation
{
    /// <summary>
    /// A parameter of a component. A value of type T that is taken into account in the simulation as
    /// a parameter on top of the time varying input and output quantities of the component.
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public class Parameter<T> : Parameter
    {
        private T value_;

        /// <summary>
        /// Constructs a new parameter for a component. This construction path allows the specification
        /// of a context type for automatic unit conversion of the parameter.
        /// </summary>
        /// <param name="c">The component that the parameter belongs to.</param>
        /// <param name="n">The name of the parameter.</param>
        /// <param name="contendType">The ContextType for doing unit conversion.</param>
        public Parameter(Component c, string n, ContextType contendType) : base(c, n)
        {
            // The initial value comes from the context type, so every parameter sharing a context
            // starts from the same text. An empty string falls back to default(T).
            contextType = contendType;

            if (contendType.InitialValue != "")
                value_ = InitialValueAs<T>(contendType);
            else
                value_ = default(T);
        }

        /// <summary>
        /// Constructs a new parameter for a subcomponent. This construction path allows the specification
        /// of a context type for automatic unit conversion of the parameter.
        /// </summary>
        /// <param name="c">The component that the parameter belongs to.</param>
        /// <param name="n">The name of the parameter.</param>
        /// <param name="contendType">The ContextType for doing unit conversion.</param>
        public Parameter(SubComponent c, string n, ContextType contendType)
            : base(c, n)
        {
            contextType = contendType;

            if (contendType.InitialValue != "")
                value_ = InitialValueAs<T>(contendType);
            else
                value_ = default(T);
        }

        /// <summary>A parameter without a physical context (UnspecificContext).</summary>
        public Parameter(Component c, string n) : this(c, n, UnspecificContext.Instance) { }

        /// <summary>A parameter of a subcomponent without a physical context (UnspecificContext).</summary>
        public Parameter(SubComponent c, string n) : this(c, n, UnspecificContext.Instance) { }

        /// <summary>
        /// The value of the parameter.
        /// </summary>
        public T Value
        {
            get
            {
                return value_;
            }
        }

        /// <summary>
        /// Sets the value of the parameter from a string.
        /// </summary>
        /// <param name="textValue"></param>
        public override void SetValueFromString(string textValue)
        {
            // Throws if the text cannot be converted to T. The previous value is kept only because
            // the assignment happens after the conversion.
            value_ = FromText<T>(textValue);
        }

        /// <summary>
        /// Returns the value of the parameter as a string representation. This value should match whats needed
        /// as input into <see cref="SetValueFromString"/>
        /// </summary>
        /// <returns></returns>
        protected internal override string ValueAsString()
        {
            // Writes with InvariantCulture so that SetValueFromString can read the text back into
            // the same value.
            return (string)(Convert.ChangeType(value_, typeof(string), System.Globalization.CultureInfo.InvariantCulture));
        }
    }
}
