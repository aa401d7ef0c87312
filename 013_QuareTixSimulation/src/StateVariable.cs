using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;

namespace QuareTix.Simulation
{
    /// <summary>
    /// StateVariable is an implementation of the IVariable interface and provides
    /// simulation state within a Component that can be used as the basis to try out 
    /// convergence routines. A StateVariale is strongly typed and supports the
    /// fundamental set of C# types.
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public class StateVariable<T> : StateVariable
    {
        //typed same as value
        //this is the variable that gets logged
        DataLogger<T> values;
        T value_;
        /// <summary>
        /// Snapshots taken by RememberValue. Reset(i) and ForgetValue(i) index into this list in
        /// the order the values were added.
        /// </summary>
        List<T> previous;
        T initialValue;

        /// <summary>
        /// POD constructor. Creates a new StateVariabe for use in a Component. The state variable is not complete
        /// until it is used within a component for something.
        /// </summary>
        /// <param name="c">The Component that the variable belongs to.</param>
        /// <param name="n">The name of the variable.</param>
        /// <param name="i">The simulation framework context.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public StateVariable(Component c, string n, SimulationInfo i, ContextType contextType)
            : base(c, n, i)
        {
            previous = new List<T>();
            this.contextType = contextType;
        }

        /// <summary>
        /// POD constructor. Creates a new StateVariable for use in a SubComponent. The state variable is not complete
        /// until it is used within a component for something.
        /// </summary>
        /// <param name="sc">The SubComponent that the variable belongs to.</param>
        /// <param name="n">The name of the variable.</param>
        /// <param name="i">The simulation framework context.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public StateVariable(SubComponent sc, string n, SimulationInfo i, ContextType contextType)
            : base(sc, n, i)
        {
            previous = new List<T>();
            this.contextType = contextType;
        }

        /// <summary>A state variable without a physical context (UnspecificContext).</summary>
        public StateVariable(Component c, string n, SimulationInfo i) : this(c, n, i, UnspecificContext.Instance) { }

        /// <summary>A state variable of a subcomponent without a physical context (UnspecificContext).</summary>
        public StateVariable(SubComponent sc, string n, SimulationInfo i) : this(sc, n, i, UnspecificContext.Instance) { }

        /// <summary>
        /// The value of the parameter, strictly typed.
        /// </summary>
        public T Value
        {
            get
            {
                return value_;
            }

            set
            {
                value_ = value;
            }
        }


        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override void RememberValue()
        {
            // Appends rather than overwrites, so several snapshots can be kept and reset to by
            // index.
            previous.Add(value_);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override void ForgetValue()
        {
            previous.Clear();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override void ForgetValue(int i)
        {
            // Removing index i shifts later snapshots down by one, so indices held elsewhere must
            // account for that.
            previous.RemoveAt(i);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override void Reset(int i)
        {
            // Restores the snapshot but keeps it, so the same point can be reset to more than
            // once.
            value_ = previous[i];
        }

        /// <summary>
        /// Logs the value of the state variable for output at the end of the simulation.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override string Log()
        {
            // Every value is recorded; the returned string below is only a formatted display copy.
            // values is null unless LogThis was set at Initialise.
            values.Log(value_);
            double t = 0;
            // Parses with the current culture while the output uses InvariantCulture, so on a
            // comma-decimal locale a number may not parse and falls through to the raw ToString.
            if (double.TryParse(value_.ToString(), out t))
            {
                // Magnitudes below 1e-12 are shown as empty rather than as a tiny number or 0.
                if (Math.Abs(t) < 1e-12)
                    return "";

                // Any unit containing "s" is rounded to whole numbers, and this is tested before
                // the W check, so a "W/m" unit is never affected but a "Ws" unit would be. For
                // example, 12.6 is shown as 13.
                if (contextType.Unit.Contains("s"))
                    return Math.Round(t).ToString(System.Globalization.CultureInfo.InvariantCulture);

                if (contextType.Unit.Contains("W/m") || contextType.Unit.Contains("W"))
                    return (Math.Round(t * 100.0) / 100.0).ToString(System.Globalization.CultureInfo.InvariantCulture);
                return t.ToString(System.Globalization.CultureInfo.InvariantCulture);
            }
            else
                return value_.ToString();
        }

        /// <summary>
        /// Returns a string representation of the logged values. This is a comma-delimited string.
        /// The returned string is used by the framework to produce the output files at simulation end.
        /// </summary>
        /// <returns>A string representation of the logged values</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override string ReturnDataAsString()
        {
            if (LogThis && values != null)
            {
                StringBuilder s = new StringBuilder();
                foreach (T val in values.Data) s.Append(Convert.ToString(val, System.Globalization.CultureInfo.InvariantCulture) + ", ");
                // Trims the trailing ", " when any values were logged.
                if (s.Length >= 2) s.Remove(s.Length - 2, 2);
                return s.ToString();
            }
            return "";
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override object[] ReturnDataAsArray()
        {
            return ReturnDataAsArray(values.Data);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override object[] ReturnDataAndAggregationAsArray()
        {
            return ReturnDataAndAggregationAsArray(values.Data);
        }

        /// <summary>
        /// If a port is logged as an aggregatePort, it has a final output value at the end of the simulation
        /// which is logged seperately. This function returns that final value as a string. It is typically only implemented
        /// by duration ports at the moment.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override string ReturnAggregatedValue()
        {
            if (LogThis && values != null)
            {
                return "";
            }
            return "";
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override void SetInitalValueFromString(string textValue)
        {
            // Marks that an explicit initial value was set, so Initialise and InitalValueAsString
            // prefer it over the context default.
            initialised = true;
            initialValue = (T)(Convert.ChangeType(textValue, typeof(T), System.Globalization.CultureInfo.InvariantCulture));
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override string InitalValueAsString()
        {
            if(initialised)
                return (string)(Convert.ChangeType(initialValue, typeof(string), System.Globalization.CultureInfo.InvariantCulture));
            else if(contextType.InitialValue != "")
                return  (string)(Convert.ChangeType(contextType.InitialValue, typeof(string), System.Globalization.CultureInfo.InvariantCulture));
            else
            {
                // Reference and nullable types have a null default and are shown as "null"; value
                // types use their lowercased text, such as "false" or "0".
                if (default(T) == null)
                    return "null";
                else
                {
                    var v = default(T).ToString().ToLower();
                    return v;
                }
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override void Initialise()
        {
            if (initialised)
            {
                // Priority order: explicit initial value, then the context's initial value, then
                // default(T).
                value_ = initialValue;
            }
            else
            {
                if (contextType.InitialValue != "")
                    value_ = (T)(Convert.ChangeType(contextType.InitialValue, typeof(T), System.Globalization.CultureInfo.InvariantCulture));
                else
                    value_ = default(T);
            }

            if (LogThis)
            {
                // A fresh logger on each Initialise discards values logged in any earlier run.
                values = new DataLogger<T>(1);
            }
        }
    }
}
