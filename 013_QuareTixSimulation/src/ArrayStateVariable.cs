/*
 * Holds an array-valued state variable. Initialise picks the starting array from text given to
 * SetInitalValueFromString, else from the context type's initial value, else uses a single default
 * element. RememberValue, ForgetValue and Reset keep a list of saved arrays so a caller can
 * restore the one saved at a given index. Initialise must run before logging, because it creates
 * the logger that Log feeds and the ReturnData methods read.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;

namespace QuareTix.Simulation
{
    public class ArrayStateVariable<T> : StateVariable
    {
        /// <summary>
        /// Created only in Initialise and only when LogThis is true. It stays null otherwise, which
        /// ReturnDataAsString checks before reading it.
        /// </summary>
        private DataLogger<T[]> valueStore;
        private T[] value;
        
        #region snapshot variables

        /// <summary>
        /// Arrays saved by RememberValue, in call order. Reset(i) reads index i, and ForgetValue(i)
        /// shifts every later index down by one.
        /// </summary>
        private List<T[]> snapshotValue;
        /// <summary>
        /// Set by SetInitalValueFromString and read only while the initialised flag is true.
        /// </summary>
        private T[] initialValueArray;

        #endregion

        public ArrayStateVariable(Component c, string n, SimulationInfo i, ContextType contendType)
            : base(c, n, i)
        {
            snapshotValue = new List<T[]>();
            contextType = contendType;
        }

        public T[] Value
        {
            get { return value; }
            set { this.value = value; }
        }

        protected internal override void RememberValue()
        {
            snapshotValue.Add(value);
        }

        protected internal override void ForgetValue()
        {
            snapshotValue.Clear();
        }

        protected internal override void ForgetValue(int i)
        {
            snapshotValue.RemoveAt(i);
        }

        protected internal override void Reset(int i)
        {
            value = snapshotValue[i];
        }

        protected internal override string Log()
        {
            valueStore.Log(value);
            return value.ToString();
        }

        protected internal override string ReturnDataAsString()
        {
            if (!LogThis || valueStore == null) return "";

            StringBuilder sw = new StringBuilder();
            // The elements of each logged array and the arrays themselves are both separated by ",
            // ". Logged rows [1,2] and [3] therefore come out as "1, 2, 3", with no row boundary.
            foreach (T[] arrayList in valueStore.Data)
            {
                StringBuilder row = new StringBuilder("");
                for (int i = 0; i < arrayList.Length; i++)
                {
                    row.Append(Convert.ToString(arrayList[i], CultureInfo.InvariantCulture) + ", ");
                }

                if (row.Length > 0) row.Remove(row.Length - 2, 2);
                sw.Append(row.ToString() + ", ");
            }

            if (sw.Length > 0) sw.Remove(sw.Length - 2, 2);
            return sw.ToString();
        }

        protected internal override object[] ReturnDataAsArray()
        {
            return ReturnDataAsArray<T[]>(valueStore.Data);
        }

        protected internal override object[] ReturnDataAndAggregationAsArray()
        {
            return ReturnDataAndAggregationAsArray<T[]>(valueStore.Data);
        }

        protected internal override string ReturnAggregatedValue()
        {
            if (!LogThis || valueStore == null)
            {
                return "";
            }

            return "no luck";
            
        }

        /// <summary>
        /// Splits on ';' and converts each part with the invariant culture, so "1.5;2" with T as
        /// double gives [1.5, 2.0]. A part that cannot convert to T makes Convert.ChangeType throw.
        /// </summary>
        protected internal override void SetInitalValueFromString(string textValue)
        {
            initialised = true;
            string[] bufferString = textValue.Split(';');
            initialValueArray = new T[bufferString.Length];

            for(int i = 0; i<bufferString.Length;i++)
            {
                initialValueArray[i] = (T)Convert.ChangeType(bufferString[i], typeof(T), CultureInfo.InvariantCulture);
            }
        }

        protected internal override string InitalValueAsString()
        {
            // Uses the same priority as Initialise, so an array set from "1.5;2" is written back
            // as "1.5;2".
            if (initialised) return string.Join(";", initialValueArray.Select(x => Convert.ToString(x, CultureInfo.InvariantCulture)).ToArray());
            else if (contextType.InitialValue != "") return contextType.InitialValue;
            else
            {
                T tmp = default(T);
                return tmp.ToString().ToLower();
            }
        }

        protected internal override void Initialise()
        {
            // Priority: text given by SetInitalValueFromString, then the context type's initial
            // value parsed the same way, then a one-element array holding default(T).
            if (initialised)
            {
                value = initialValueArray;
            }
            else if (contextType.InitialValue != "")
            {
                string[] array = contextType.InitialValue.Split(';');
                T[] buffer = new T[array.Length];

                for (int i = 0; i < array.Length; i++)
                {
                    buffer[i] = (T)Convert.ChangeType(array[i], typeof(T), CultureInfo.InvariantCulture);
                }
                value = buffer;
            }
            else
            {
                value = new T[1] { default(T) };
            }

            if (LogThis)
            {
                valueStore = new DataLogger<T[]>(1);
            }
        }
    }
}
