/*
 * Holds a text-valued state variable that collects notices. When LogThis is set, the Value setter
 * keeps one value per step end time. Log joins those values into one ";" list, stores it in the
 * logger and starts a new period, and ReturnAggregatedValue merges all logged lists.
 * RememberValue, ForgetValue and Reset keep a separate list for restoring a value by index. When
 * LogThis is true, Initialise must run before Value is set or Log is called, because it creates
 * the logger and the snapshot lists.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace QuareTix.Simulation
{
    public class NoticeStateVariable : StateVariable
    {
        /// <summary>
        /// Values saved by RememberValue, in call order. Reset(i) restores entry i, and
        /// ForgetValue(i) shifts later entries down.
        /// </summary>
        private List<string> valueHistories;
        private DataLogger<string> valueStore;
        private string value;

        #region snapshot variables

        /// <summary>
        /// Values set during the current log period, at most one per step end time. Each Log call
        /// empties it.
        /// </summary>
        private List<string> snapshotValue;
        /// <summary>
        /// Holds one more entry than snapshotValue: first the period's start time, then the step
        /// end time of each stored value. This gives the setter a last entry to compare against.
        /// </summary>
        private List<double> snapshotTime;

        #endregion

        private string initialValue;

        public NoticeStateVariable(Component c, string n, SimulationInfo i, ContextType contextType)
            : base(c, n, i)
        {
            valueHistories = new List<string>();
            snapshotTime = new List<double>();
            this.contextType = contextType;
        }

        public NoticeStateVariable(SubComponent sc, string n, SimulationInfo i,ContextType contextType)
            : base(sc, n, i)
        {
            valueHistories = new List<string>();
            snapshotTime = new List<double>();
            this.contextType = contextType;
        }

        public string Value
        {
            get { return value; }
            set {
                // Example: the period starts at 0. Setting "a" with step end 1 gives values [a]
                // and times [0,1]. Setting "b" in the same step overwrites the values to [b].
                // Setting "c" at step end 2 gives values [b,c] and times [0,1,2].
                if (LogThis)
                {
                    /// Remove snapshot value from future of snapshot
                    if (snapshotTime.Last() > info.EndOfTimeStep)
                    {
                        // Removes just the most recent time and value together, keeping the two
                        // lists paired. The checks below then store this value under the current
                        // step end.
                        snapshotTime.RemoveAt(snapshotTime.Count - 1);
                        snapshotValue.RemoveAt(snapshotValue.Count - 1);
                    }

                    if (snapshotTime.Last() < info.EndOfTimeStep)
                    {
                        snapshotValue.Add(value);
                        snapshotTime.Add(info.EndOfTimeStep);
                    }
                    else
                    {
                        // The last stored value has the same step end, so the newer value replaces
                        // it instead of adding a second entry.
                        snapshotValue[snapshotValue.Count - 1] = value;
                    }
                }
                    
                this.value = value;
            }
        }

        protected internal override void RememberValue()
        {
            valueHistories.Add(this.value);
        }

        protected internal override void ForgetValue()
        {
            valueHistories.Clear();
        }

        protected internal override void ForgetValue(int i)
        {
            valueHistories.RemoveAt(i);
        }

        protected internal override void Reset(int i)
        {
            value = valueHistories[i];
        }

        protected internal override String Log()
        {
            string delimiter = ";";
            StringBuilder data = new StringBuilder();

            // Joins the period's notices with ";", skipping empties and a notice equal to the last
            // entry already in the result, so "a","a","b" gives "a;b".
            foreach (string str in snapshotValue)
            {
                if (!string.IsNullOrEmpty(str))
                {
                    if (data.Length == 0)
                    {
                        data.Append(str);
                    }
                    else
                    {
                        // The third test makes the match a whole entry. With result "ba" and
                        // notice "a", the ending "a" is preceded by 'b', not ';', so the result
                        // becomes "ba;a".
                        int length = str.Length;
                        if (data.Length < length || data.ToString(data.Length - length, length) != str
                            || (data.Length > length && data[data.Length - length - 1] != delimiter[0]))
                        {
                            data.Append(delimiter + str);
                        }
                    }
                }
            }

            valueStore.Log(data.ToString());

            // Starts the next period with no values and the current simulation time as its first
            // time entry, the same layout Initialise creates.
            snapshotValue.Clear();
            snapshotTime.Clear();

            snapshotTime.Add(info.SimulationTime);
            return data.ToString();
        }

        protected internal override String ReturnDataAsString()
        {
            if (!LogThis || valueStore == null) return "";

            StringBuilder sw = new StringBuilder();
            foreach (string str in valueStore.Data)
            {
                sw.Append(Convert.ToString(str, CultureInfo.InvariantCulture) + ", ");
            }

            if (sw.Length > 0) sw.Remove(sw.Length - 2, 2);
            return sw.ToString();
        }

        protected internal override object[] ReturnDataAsArray()
        {
            return ReturnDataAsArray<String>(valueStore.Data);
        }

        protected internal override object[] ReturnDataAndAggregationAsArray()
        {
            return ReturnDataAndAggregationAsArray<String>(valueStore.Data);
        }

        protected internal override String ReturnAggregatedValue()
        {
            if (!LogThis || valueStore == null)
            {
                return "";
            }

            string delimiter = ";";

            StringBuilder data = new StringBuilder();

            // Merges all logged entries into one ";" list, adding each part only if its text is
            // not already an entry in the result, so "x;y" then "y;z" gives "x;y;z".
            foreach (string str in valueStore.Data)
            {
                if (!string.IsNullOrEmpty(str))
                {
                    if (data.Length == 0)
                    {
                        // The first non-empty entry is taken whole without splitting, so "a;a" as
                        // the first entry stays "a;a".
                        data.Append(str);
                    }
                    else
                    {
                        if (str.ToString().Contains(delimiter))
                        {
                            string[] splitStr = str.Split(delimiter.ToCharArray());
                            foreach (string s in splitStr)
                                if (!data.ToString().Split(delimiter.ToCharArray()).Contains(s))
                                {
                                    data.Append(delimiter + s);
                                }
                        }
                        else
                        {
                            if (!data.ToString().Split(delimiter.ToCharArray()).Contains(str))
                            {
                                data.Append(delimiter + str);
                            }
                        }
                    }
                }
            }

            return data.ToString();
        }

        protected internal override void SetInitalValueFromString(string textValue)
        {
            initialised = true;

            initialValue = textValue;
        }

        protected internal override string InitalValueAsString()
        {
            if (initialised) return initialValue;
            else if (contextType.InitialValue != "") return contextType.InitialValue;
            else return String.Empty;
        }

        protected internal override void Initialise()
        {
            // Priority: text given by SetInitalValueFromString, then the context type's initial
            // value, then an empty string. InitalValueAsString follows the same order.
            if (initialised)
            {
                value = initialValue;
            }
            else if(contextType.InitialValue != "") value = contextType.InitialValue;
            else
            {
                value = String.Empty;
            }

            if (LogThis)
            {
                valueStore = new DataLogger<string>(1);
                snapshotValue = new List<string>(info.NumberOfStepsBetweenLogs);
                // Seeds the time list with the start time so the setter's first Last() call finds
                // an entry. The capacity argument only sizes the list.
                snapshotTime = new List<double>(info.NumberOfStepsBetweenLogs) { info.SimulationTime };
            }
        }
    }
}
