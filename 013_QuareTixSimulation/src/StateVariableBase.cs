/*
 * Untyped base of the state variables of a component or subcomponent. Each one adds itself to its
 * owner's list when it is constructed, and derived types supply the typed value handling. The two
 * array helpers shape the logged values into result columns headed by FullName. When logging is
 * off, they still return the header, so the column stays in the results without any values.
 */
using System;
using System.Collections.Generic;
using QuareTix.Simulation.ObjectInterface;

namespace QuareTix.Simulation
{
    /// <summary>
    /// Untyped base of the state variables of a component or subcomponent; each registers itself
    /// with its owner on construction. FullName is "owner_name", the column title that result
    /// lookups search for.
    /// </summary>
    public abstract class StateVariable : IStateVariable
    {
        protected ContextType contextType;
        protected SimulationInfo info;
        protected bool initialised;
        private readonly string name;
        /// <summary>
        /// This copies the owner's name at construction time, so FullName does not follow a later
        /// rename of the owner.
        /// </summary>
        private readonly string parentName;
        private bool logThis;

        protected StateVariable(Component c, string n, SimulationInfo i)
        {
            name = n;
            info = i;
            parentName = c.Name;
            // The owner's list is not checked for duplicates, so each construction adds one more
            // entry.
            c.StateVariablesOfComponent.Add(this);
        }

        protected StateVariable(SubComponent sc, string n, SimulationInfo i)
        {
            name = n;
            info = i;
            parentName = sc.ParentName;
            sc.StateVariables.Add(this);
        }

        public string Name { get { return name; } }
        public string FullName { get { return parentName + "_" + name; } }
        public bool LogThis { get { return logThis; } set { logThis = value; } }
        /// <summary>
        /// A read-only alias of LogThis.
        /// </summary>
        public bool Logging { get { return logThis; } }
        public ContextType Context { get { return contextType; } }
        /// <summary>
        /// Reads contextType, which derived classes must set before Unit is used.
        /// </summary>
        public string Unit { get { return contextType.Unit; } }
        public string InitialValueString { get { return InitalValueAsString(); } }

        protected internal abstract void RememberValue();
        protected internal abstract void ForgetValue();
        protected internal abstract void ForgetValue(int i);
        protected internal abstract void Reset(int i);
        protected internal abstract string Log();
        protected internal abstract string ReturnDataAsString();
        protected internal abstract object[] ReturnDataAsArray();
        protected internal abstract object[] ReturnDataAndAggregationAsArray();
        protected internal abstract string ReturnAggregatedValue();
        protected internal abstract void SetInitalValueFromString(string textValue);
        protected internal abstract string InitalValueAsString();
        protected internal abstract void Initialise();

        /// <summary>Element 0 is FullName, the logged values follow.</summary>
        protected object[] ReturnDataAsArray<T>(List<T> loggedValues)
        {
            // For owner "A", name "P" and logged values [1.0, 2.0], the result is {"A_P", 1.0,
            // 2.0}; with logging off it is just {"A_P"}.
            if (!LogThis || loggedValues == null)
                return new object[] { FullName };
            object[] v = new object[loggedValues.Count + 1];
            v[0] = FullName;
            for (int k = 0; k < loggedValues.Count; k++)
                v[k + 1] = loggedValues[k];
            return v;
        }

        /// <summary>Elements: aggregated value, unit, FullName, then the logged values.</summary>
        protected object[] ReturnDataAndAggregationAsArray<T>(List<T> loggedValues)
        {
            // Keeps FullName at index 2, with nulls in front, so both shapes put the title in the
            // same place.
            if (!LogThis || loggedValues == null)
                return new object[] { null, null, FullName };
            object[] v = new object[loggedValues.Count + 3];
            // ReturnAggregatedValue is implemented by the derived type and returns a string.
            v[0] = ReturnAggregatedValue();
            v[1] = Unit;
            v[2] = FullName;
            for (int k = 0; k < loggedValues.Count; k++)
                v[k + 3] = loggedValues[k];
            return v;
        }
    }
}
