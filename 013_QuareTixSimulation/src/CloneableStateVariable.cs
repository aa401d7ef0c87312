using System;
using System.Collections.Generic;
using System.Text;
using QuareTix.Simulation;

namespace QuareTix.Simulation
{
    /// <summary>
    /// A StateVariable for a IClonable type value.
    /// </summary>
    public class CloneableStateVariable : StateVariable
    {
        DataLogger<int> data;

        ICloneable value;

        /// <summary>
        /// The value.
        /// </summary>
        public ICloneable Value
        {
            // The getter returns a fresh clone, so callers can never change the held value through
            // the returned reference; it throws if the value is still null after Initialise.
            get { return (ICloneable)value.Clone(); }
            // The incoming object is cloned before storing, so later changes by the caller do not
            // reach this state variable.
            set { this.value = (ICloneable)value.Clone(); }
        }

        //for recording
        List<ICloneable> storedValues;

        /// <summary>
        /// Initializes a new instance of the <see cref="CloneableStateVariable"/> class.
        /// </summary>
        /// <param name="c">The c.</param>
        /// <param name="n">The n.</param>
        /// <param name="i">The i.</param>
        /// <param name="contextType">Type of the context.</param>
        public CloneableStateVariable(Component c, string n, SimulationInfo i, ContextType contextType)
            : base(c, n, i)
        {
            storedValues = new List<ICloneable>();

            this.contextType = contextType;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CloneableStateVariable"/> class.
        /// </summary>
        /// <param name="sc">The sc.</param>
        /// <param name="n">The n.</param>
        /// <param name="i">The i.</param>
        /// <param name="contextType">Type of the context.</param>
        public CloneableStateVariable(SubComponent sc, string n, SimulationInfo i, ContextType contextType)
            : base(sc, n, i)
        {
            storedValues = new List<ICloneable>();

            this.contextType = contextType;
        }

        /// <summary>
        /// Stores the current value in the backup list, for use in <see cref="StateVariable.Reset(int)"/>.
        /// </summary>
        protected internal override void RememberValue()
        {
            // The reference is stored without cloning, which is enough only because Value always
            // replaces the held object with a new clone instead of changing it in place.
            this.storedValues.Add(value);
        }

        /// <summary>
        /// Removes all values from the backup list.
        /// </summary>
        protected internal override void ForgetValue()
        {
            this.storedValues.Clear();
        }

        /// <summary>
        /// Removes the specified value from the backup list.
        /// </summary>
        /// <param name="i"></param>
        protected internal override void ForgetValue(int i)
        {
            // Removing an entry moves every later snapshot down one place, which shifts the
            // indices that Reset then expects.
            this.storedValues.RemoveAt(i);
        }

        /// <summary>
        /// Resets the value to the contents of the backup list position i.
        /// </summary>
        /// <param name="i"></param>
        protected internal override void Reset(int i)
        {
            // Restoring shares the stored reference with the backup list, and the list entry is
            // kept, so the same position can be restored again.
            value = this.storedValues[i];
        }

        /// <summary>
        /// Adds the current value to the DataLogger.
        /// </summary>
        /// <returns></returns>
        protected internal override string Log()
        {
            // Only a constant 0 is logged and the held object is never recorded, so exports show
            // one zero for each logged step.
            data.Log(0);
            return "";
        }

        /// <summary>
        /// Returns the contents of the DataLogger as a comma seperated list of values.
        /// </summary>
        /// <returns></returns>
        protected internal override string ReturnDataAsString()
        {
            if (!LogThis || data == null)
                return "";

            StringBuilder sb = new StringBuilder();
            foreach (int i in data.Data)
            {
                sb.Append(Convert.ToString(i, System.Globalization.CultureInfo.InvariantCulture) + ", ");
            }
            // This drops the trailing ", " after the last entry; for entries 0 and 0 the text
            // becomes "0, 0". If nothing was logged the builder stays empty and nothing is
            // removed.
            if (sb.Length >= 2)
                sb.Remove(sb.Length - 2, 2);

            return sb.ToString();
        }

        /// <summary>
        /// Returns the contents of the DataLogger as an array of values.
        /// </summary>
        /// <returns></returns>
        protected internal override object[] ReturnDataAsArray()
        {
            // This reads data without a null check, so it throws when LogThis was false at
            // Initialise.
            return base.ReturnDataAsArray<int>(data.Data);
        }

        /// <summary>
        /// Returns the contents of the DataLogger along with aggregation information as an array of values.
        /// </summary>
        /// <returns></returns>
        protected internal override object[] ReturnDataAndAggregationAsArray()
        {
            return base.ReturnDataAndAggregationAsArray<int>(data.Data);
        }

        /// <summary>
        /// Returns the aggregated value as a string.
        /// </summary>
        /// <returns></returns>
        protected internal override string ReturnAggregatedValue()
        {
            if (!LogThis || data == null)
                return "";

            return "???" ;
        }


        /// <summary>
        /// Overrides the initial value of the state varible
        /// </summary>
        /// <param name="textValue">The new intial value as specified in the orchestration file.</param>
        protected internal override void SetInitalValueFromString(string textValue)
        {
            // The text is ignored; the call only marks the variable as initialised.
            this.initialised = true;
        }

        /// <summary>
        /// Returns the initial value as a string in a format that can be parsed by the lex/yacc orchestration parser.
        /// </summary>
        /// <returns>
        /// The initial value in a format that can be parsed by the lex/yacc orchestration parser.
        /// </returns>
        protected internal override string InitalValueAsString()
        {
            return "CloneableStateVariable";
        }

        /// <summary>
        /// Initialises this instance.
        /// </summary>
        protected internal override void Initialise()
        {
            // The value is null until Value is set, so reading Value before then throws.
            value = null;

            if (LogThis)
                data = new DataLogger<int>(1);
        }
    }
}
