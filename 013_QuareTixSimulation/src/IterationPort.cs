using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace QuareTix.Simulation
{
    /// <summary>
    /// This is a specialised type of Port. It is identical to the normal <see cref="Port"/>, 
    /// except it fixes the type of the connection to be a double.
    /// In addition, IterationPorts, and the connections they provide, are used by the framework to do iteration
    /// as part of solving algebraic loops.
    /// </summary>
    public class IterationPort : Port, IIterationPort
    {
        /// <summary>
        /// The connection assigned to this port.
        /// </summary>
        protected Connection<double> connection;

        /// <summary>
        /// Holds the last value read or written through this port. It is updated only when LogThis
        /// is set and is what Log() records.
        /// </summary>
        private double internalvalue;

        DataLogger<double> vals;

        /// <summary>
        /// Constructs a new IterationPort. This creates a port belonging to a specific
        /// Component in the system. The port is not complete until it is connected.
        /// </summary>
        /// <param name="c">The Component that the port belongs to.</param>
        /// <param name="n">The name of the port.</param>
        /// <param name="i">The simulation framework context.</param>
        /// <param name="contendType">The context-type of the port. This is used for automatic system initialisation of unit conversion between components</param>
        /// <param name="classification">The type of variable this port represents</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IterationPort(Component c, string n, SimulationInfo i, ContextType contendType, PortClassification classification)
            : base(c, n, i)
        {
            // The port stays unconnected until the framework calls SetConnection or
            // MakeConnection. Until then OldValue, NewValue's getter and SetIterationStartValue
            // would fail on the null connection.
            connection = null;
            contextType = contendType;
            this.classification = classification;

            // Registering with the owner makes the framework aware of this port when it prepares
            // algebraic loops for iteration.
            c.IterationPorts.Add(this);
        }

        /// <summary>
        /// Constructs a new IterationPort. This creates a port belonging to a specific
        /// Component in the system. The port is not complete until it is connected.
        /// </summary>
        /// <param name="c">The Component that the port belongs to.</param>
        /// <param name="n">The name of the port.</param>
        /// <param name="i">The simulation framework context.</param>
        /// <param name="contendType">The context-type of the port. This is used for automatic system initialisation of unit conversion between components</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IterationPort(Component c, string n, SimulationInfo i, ContextType contendType)
            : this(c,n,i,contendType, PortClassification.Unclassified)
        {
        }

        /// <summary>
        /// Constructs a new port for a SubComponent. This creates a port belonging to a specific
        /// subcomponent in the system. The port is not complete until it is connected.
        /// </summary>
        /// <param name="sc">The SubComponent that the port belongs to.</param>
        /// <param name="n">The name of the port.</param>
        /// <param name="i">The simulation framework context.</param>
        /// <param name="contendType">The context-type of the port. This is used for automatic system initialisation of unit conversion between components</param>
        /// <param name="classification">The type of variable this port represents</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IterationPort(SubComponent sc, string n, SimulationInfo i, ContextType contendType, PortClassification classification)
            : base(sc, n, i)
        {
            connection = null;
            contextType = contendType;
            this.classification = classification;
            
            sc.IterationPorts.Add(this);
        }

        /// <summary>
        /// Constructs a new port for a SubComponent. This creates a port belonging to a specific
        /// subcomponent in the system. The port is not complete until it is connected.
        /// </summary>
        /// <param name="sc">The SubComponent that the port belongs to.</param>
        /// <param name="n">The name of the port.</param>
        /// <param name="i">The simulation framework context.</param>
        /// <param name="contextType">The context-type of the port. This is used for automatic system initialisation of unit conversion between components</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IterationPort(SubComponent sc, string n, SimulationInfo i, ContextType contextType)
            : this(sc, n, i, contextType, PortClassification.Unclassified)
        {

        }

        /// <summary>
        /// Returns a reference to the connection.
        /// </summary>
        public override Connection Connection
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get 
            {
                return connection;
            }
        }

        /// <summary>
        /// Returns true if new value is available from within the connected connection.
        /// </summary>
        public override bool NewValueAvailable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // An unconnected port reports no new value rather than throwing, so components can
                // test it safely.
                return connection == null ? false : connection.NewValueAvailable;
            }
        }

        /// <summary>
        /// Returns the oldValue of the connection. This is strictly typed.
        /// The oldValue of a port requires input ports with an oldValue and a newValue
        /// to be hooked up, hence it is not valid in the initialisation path.
        /// </summary>
        public double OldValue
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // No null check here, so reading OldValue before a connection exists throws.
                double t = connection.OldValue;
                if (LogThis)
                {
                    internalvalue = t;
                }
                return t;
            }
        }

        /// <summary>
        /// Returns the NewValue of the connection. This is strictly typed.
        /// The NewValue of a port requires input ports with an oldValue and a newValue
        /// to be hooked up, hence it is not valid in the initialisation path.
        /// 
        /// Calling the setter of this variable sets the value of the variable of the output
        /// port that this connection is attached to.
        /// </summary>
        public double NewValue
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                double t = connection.NewValue;
                if (LogThis)
                {
                    internalvalue = t;
                }
                return t;
            }

            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                if (LogThis)
                {
                    internalvalue = value;
                }

                // Writes to an unconnected port are still logged but otherwise dropped.
                if (connection != null)
                    connection.NewValue = value;
            }
        }

        /// <summary>
        /// Sets the iteration startup value. This is typically done in the Initialisation
        /// stage of simulation, but may be useful in the Simulate function for some complex
        /// components.
        /// This gets directly forwarded to the underlying connection.
        /// </summary>
        /// <param name="sValue"></param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SetIterationStartValue(double sValue)
        {
            connection.SetIterationStartValue(sValue);
        }

        /// <summary>
        /// This function is called by the framework when making a connection between two ports (interface variables).
        /// 
        /// This creates the value of the type connection object that is required, and ensures that
        /// the port has been initialised with the correct values.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override void SetConnection(Connection connection)
        {
            // The base call runs before the type check, so the base sees the connection even if
            // this method then throws.
            base.SetConnection(connection);

            // Only double connections are accepted, since the field is typed Connection<double>
            // and the cast below relies on this check.
            if (connection.DataType != typeof(double))
            {
                throw new SimulationFrameworkException("The port " + this.Name + " expects a connection of type double, while " + connection.Name + " is not.");
            }

            // A context mismatch is only a warning. ExceptionHandling decides whether it is
            // thrown; otherwise the connection is still made.
            if (connection.Context != contextType)
            {
                string errorMessage = "Warning: The port " + FullName + " is of the context type " + contextType.Name + ", while the connection to it, " + connection.Name + ", is type " + connection.Context.Name + ". This may cause unexpected errors in unit conversion.";
                SimulationFrameworkWarning warning = new SimulationFrameworkWarning(errorMessage);

                if (ExceptionHandling.Throw(warning.GetType()))
                    throw warning;
            }

            this.connection = (Connection<double>)connection;
        }

        /// <summary>
        /// This function is called by the framework when making a connection between two ports (interface variables).
        /// 
        /// This creates the value of the type connection object that is required, and ensures that
        /// the port has been initialised with the correct values.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override Connection MakeConnection()
        {
            base.MakeConnection();

            // The new connection takes this port's context, so SetConnection on the other side
            // compares against it.
            connection = new Connection<double>(FullName, info, contextType);

            return connection;
        }

        /// <summary>
        /// Logs the value of the port, currently only valid for ports that are OldValue in nature, such as input ports
        /// for a multi-stage port or output ports for an Algebraic Port.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override string Log()
        {
            // Log throws a NullReferenceException unless Initialise ran with LogThis set, because
            // vals is only created there.
            vals.Log(internalvalue);
            return internalvalue.ToString(System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Returns a string representation of the logged values. This is a comma-delimited string.
        /// The returned string is used by the framework to produce the output files at simulation end.
        /// </summary>
        /// <returns>A string representation of the logged values</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override string ReturnDataAsString()
        {
            if (LogThis && vals != null)
            {
                StringBuilder s = new StringBuilder();
                foreach (double val in vals.Data) { double t = val; s.Append(Convert.ToString(t, System.Globalization.CultureInfo.InvariantCulture) + ", "); }
                // Trims the trailing ", " when any values were logged.
                if (s.Length >= 2) s.Remove(s.Length - 2, 2);
                return s.ToString();
            }
            return "";
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override object[] ReturnDataAsArray()
        {
            // vals is null when LogThis was false at Initialise, and this call has no guard for
            // that.
            return ReturnDataAsArray(vals.Data);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override object[] ReturnDataAndAggregationAsArray()
        {
            return ReturnDataAndAggregationAsArray(vals.Data);
        }

        /// <summary>
        /// If a port is logged as an aggregatePort, it has a final output value at the end of the simulation
        /// which is logged seperately. This function returns that final value as a string. It is typically only implemented
        /// by duration ports at the moment.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override string ReturnAggregatedValue()
        {
            if (LogThis && vals != null)
            {
                return "";
            }
            return "";
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected internal override void Initialise()
        {
            if (LogThis)
            {
                if (connection != null)
                {
                    // When connected, logging starts from the connection's old value; otherwise it
                    // starts from the context's initial value, or 0.0 when that is empty.
                    internalvalue = connection.OldValue;
                }
                else
                {
                    if (contextType.InitialValue != "")
                        internalvalue = (double)(Convert.ChangeType(contextType.InitialValue, typeof(double), System.Globalization.CultureInfo.InvariantCulture));
                    else
                        internalvalue = 0.0;
                }
                // The logger is created only for logged ports, and Log and the ReturnData methods
                // depend on it.
                vals = new DataLogger<double>(1);
            }
        }

        /// <summary>
        /// This function is used internally by the QuareTix Simulation Framework and PrepareForIteration should
        /// not be used directly by a Component.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void PrepareConnectionForIteration()
        {
            if (connection != null)
            {
                // Marks the connection's current value as the point iteration restarts from. An
                // unconnected port cannot take part in iteration, so it throws instead.
                connection.SetAsIterationStartPoint();
            }
            else
            {
                throw new SimulationException("Cannot prepare for iteration the port " + FullName +
                    ", it has no connection.");
            }
        }
    }
}
