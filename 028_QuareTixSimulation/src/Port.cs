/*
 * Abstract base for simulation ports: each port registers itself with its owning component or
 * subcomponent, carries a context type and classification, and turns logged values into object
 * rows for output. Every constructor chains to the private one, which stores the name and
 * SimulationInfo, then records a parent name and adds the port to the owner's port list.
 * Subclasses supply the connection, the logged data and the aggregation, and the generic helpers
 * here arrange those values into rows headed by FullName. SetConnection and MakeConnection store
 * nothing and only raise a SimulationFrameworkWarning when a connection already exists; that
 * warning is thrown only under the Debug exception policy.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Globalization;
using QuareTix.Simulation.ObjectInterface;

namespace QuareTix.Simulation
{
    public abstract class Port : IPort
    {
        protected SimulationInfo info;
        protected ContextType contextType;
        protected PortClassification classification;
        /// <summary>
        /// Only given an initial capacity here; nothing in this class adds entries.
        /// </summary>
        protected List<double> logTimes;

        private String name;
        private String parentName;
        private bool logThis;

        #region To be inherited

        public abstract bool NewValueAvailable { get; }
        public abstract Connection Connection { get; }
        protected internal abstract String Log();
        protected internal abstract String ReturnDataAsString();
        protected internal abstract Object[] ReturnDataAsArray();
        protected internal abstract Object[] ReturnDataAndAggregationAsArray();
        protected internal abstract String ReturnAggregatedValue();
        protected internal abstract void Initialise();

        #endregion

        #region Constructors

        [MethodImpl(MethodImplOptions.NoInlining)]
        private Port(String n, SimulationInfo i)
        {
            name = n;
            info = i;
            // The info argument must not be null, because it is dereferenced here to size
            // logTimes.
            logTimes = new List<double>(this.info.NumberOfStepsBetweenLogs);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected Port(Component c, String n, SimulationInfo i)
            : this(n, i)
        {
            parentName = c.Name;
            // The port joins the component's list before any derived constructor has run.
            c.PortsOfComponent.Add(this);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected Port(Component c, String n, SimulationInfo i, PortClassification classification)
            : this(c, n, i)
        {
            this.classification = classification;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected Port(SubComponent sc, String n, SimulationInfo i)
            : this(n, i)
        {
            // A subcomponent's port is named after the enclosing parent, so FullName reads
            // "parent_port".
            parentName = sc.ParentName;
            sc.Ports.Add(this);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected Port(SubComponent sc, String n, SimulationInfo i, PortClassification classification)
            : this(sc, n, i)
        {
            this.classification = classification;
        }

        #endregion

        #region Methods

        public ContextType Context { [MethodImpl(MethodImplOptions.NoInlining)] get { return contextType; } }
        public PortClassification Classification { [MethodImpl(MethodImplOptions.NoInlining)] get { return classification; } }
        public String Name { [MethodImpl(MethodImplOptions.NoInlining)] get { return name; } }
        /// <summary>
        /// For example, parent "Pump" and name "In" give "Pump_In"; a null parent name gives "_In".
        /// </summary>
        public String FullName { [MethodImpl(MethodImplOptions.NoInlining)] get { return parentName + "_" + name; } }
        public bool LogThis { [MethodImpl(MethodImplOptions.NoInlining)] get { return logThis; } [MethodImpl(MethodImplOptions.NoInlining)] set { logThis = value; } }

        public bool Logging { [MethodImpl(MethodImplOptions.NoInlining)]  get { return LogThis; } }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal virtual void SetConnection(Connection c)
        {
            // Under the Release policy the warning is discarded and the call does nothing. The
            // argument c is read only in this branch, where a null c would throw.
            if (this.Connection != null)
            {
                SimulationFrameworkWarning w = new SimulationFrameworkWarning("Attempting to set connection of port '" + this.Name + "' to '" + c.Name + "' but connection is already set to '" + this.Connection.Name + "'. Keeping current connection.");
                if (ExceptionHandling.Throw(w.GetType())) throw w;
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal virtual Connection MakeConnection()
        {
            if (this.Connection != null)
            {
                SimulationFrameworkWarning w = new SimulationFrameworkWarning("Attempting to create new connection for port '" + this.Name + "' but connection is already set to '" + this.Connection.Name + "'. Keeping current connection.");
                if (ExceptionHandling.Throw(w.GetType())) throw w;
            }
            // Returns whatever the subclass reports, which is null when no connection exists.
            return this.Connection;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected Object[] ReturnDataAsArray<T>(List<T> loggedValues)
        {
            // With logging off or no list, the row holds only the full name.
            if (!LogThis || loggedValues == null)
                return new Object[] { this.FullName };

            // For logged values a, b, c the row becomes FullName, a, b, c.
            Object[] v = new Object[loggedValues.Count + 1];
            v[0] = this.FullName;
            int k = 1;
            foreach (T t in loggedValues)
            {
                v[k] = t;
                k++;
            }
            return (v);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected Object[] ReturnDataAndAggregationAsArray<T>(List<T> loggedValues)
        {
            // The two nulls keep the name at index 2, matching the layout of a full row.
            if (!LogThis || loggedValues == null)
                return new Object[] { null, null, this.FullName };

            int avgOffset = 3;  //1 = Aggregation, 2 = Unit, 3 = FullName
            Object[] v = new Object[loggedValues.Count + avgOffset];
            v[0] = this.ReturnAggregatedValue();
            v[1] = contextType.Unit;
            v[2] = FullName;
            for (int k = 0; k < loggedValues.Count; k++)
            {
                // Values are round-tripped through ToString and double.Parse, so a non-numeric T
                // throws FormatException. Watt values are rounded to whole numbers, so 1234.6
                // gives "1235", and a result of 0 becomes an empty cell.
                if (contextType.Unit.Contains("[W]"))
                {
                    var temp = Math.Round(double.Parse(loggedValues[k].ToString()));
                    String value = (Math.Abs(temp) < 0.1) ? "" : temp.ToString(CultureInfo.InvariantCulture);
                    v[k + avgOffset] = value;
                }
                else if (contextType.Unit.Contains("[%]"))
                {
                    // Percent values keep two decimals, so 0.12345 becomes 0.12. Output uses the
                    // invariant culture, so the decimal separator is always a point.
                    var temp = Math.Round(100.0 * double.Parse(loggedValues[k].ToString())) / 100.0;
                    String value = (Math.Abs(temp) < 0.000000000001) ? "" : temp.ToString(CultureInfo.InvariantCulture);
                    v[k + avgOffset] = value;
                }
                else if (contextType.Unit.Equals("[-]"))
                {
                    // This branch needs an exact "[-]" match, whereas the two branches above
                    // accept any unit containing their tag.
                    var temp = Math.Round(100.0 * double.Parse(loggedValues[k].ToString())) / 100.0;
                    String value = (Math.Abs(temp) < 0.000000000001) ? "" : temp.ToString(CultureInfo.InvariantCulture);
                    v[k + avgOffset] = value;
                }
                else
                {
                    // Any other unit is stored unformatted, as the original value.
                    v[k + avgOffset] = loggedValues[k];
                }


            }
            return (v);
        }

        /// <summary>
        /// Values above 10000 are rounded to whole numbers, so 12345.678 gives "12346". Values up
        /// to and including 10000 keep four decimals, so 3.14159265 gives "3.1416". Unlike the row
        /// helpers, the result is formatted with the current culture.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal String ErgebnisseRunden(double Ergebnis)
        {
            double res = 0;
            if (Ergebnis > 10000)
            {
                res = Math.Round(Ergebnis, 0);
                return res.ToString(CultureInfo.CurrentCulture);
            }
            else
            {
                res = Math.Round(Ergebnis, 4);
                return res.ToString(CultureInfo.CurrentCulture);
            }
        }

        #endregion
    }
}
