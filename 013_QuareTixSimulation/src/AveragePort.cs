namespace QuareTix.Simulation
{
	using System;
	using System.Collections.Generic;
	using System.Linq;
	using System.Text;
	using System.Globalization;

	
    /// <summary>
    /// This class models an port which writes its value for know time slots between two data points
    /// </summary>
	public class AveragePort : Port
	{
		/// <summary>
		/// Connection that will be used by this port. If it is <code>null</code> it is not connected.
		/// </summary>
		protected Connection<double> connection;
		
        /// <summary>
        /// Values logged within the current log interval; entry i holds from logTimes[i] to
        /// logTimes[i+1].
        /// </summary>
        private List<double> valuesToLog;
        private DataLogger<double> averageLogger;
		
		/// <summary>
		/// Construtor, that creates a new <code>AveragePort</code> for a <code>Component</code> with a given type.
		/// </summary>
		/// <param name="c">
		/// The <code>Component</code> to whom this port belongs to.
		/// </param>
		/// <param name="n">
		/// The name of this port.
		/// </param>
		/// <param name="i">
		/// The <code>SimulationInfo</code> objects that holds information about the current simulation run.
		/// </param>
		/// <param name="contextType">
		/// The type of this port. This type is also used to check connected ports. See <code>QuareTix.Simulation.*Types.*</code> for a list of predefined typess.
		/// </param>
		/// <param name="classification">
		/// This port's Classification.
		/// </param>
		public AveragePort(Component c, string n, SimulationInfo i, ContextType contextType, PortClassification classification)
			: base(c, n, i)
		{
			connection = null;
			this.contextType = contextType;
			this.classification = classification;
		}
		/// <summary>
		/// Construtor, that creates a new <code>AveragePort</code> for a <code>Component</code> with a given type. The classification of the port defaults to an Input Port.
		/// </summary>
		/// <param name="c">
		/// The <code>Component</code> to whom this port belongs to.
		/// </param>
		/// <param name="n">
		/// The name of this port.
		/// </param>
		/// <param name="i">
		/// The <code>SimulationInfo</code> objects that holds information about the current simulation run.
		/// </param>
		/// <param name="contextType">
		/// The type of this port. This type is also used to check connected ports. See <code>QuareTix.Simulation.*Types.*</code> for a list of predefined typess.
		/// </param>
		public AveragePort(Component c, string n, SimulationInfo i, ContextType contextType)
			: this(c, n, i, contextType, PortClassification.Input)
		{
		}
		
		
		/// <summary>
		/// Construtor, that creates a new <code>AveragePort</code> for a <code>SubComponent</code> with a given type.
		/// </summary>
		/// <param name="sc">
		/// The <code>SubComponent</code> to whom this port belongs to.
		/// </param>
		/// <param name="n">
		/// The name of this port.
		/// </param>
		/// <param name="i">
		/// The <code>SimulationInfo</code> objects that holds information about the current simulation run.
		/// </param>
		/// <param name="contextType">
		/// The type of this port. This type is also used to check connected ports. See <code>QuareTix.Simulation.*Types.*</code> for a list of predefined typess.
		/// </param>
		/// <param name="classification">
		/// This port's Classification.
		/// </param>
		public AveragePort(SubComponent sc, string n, SimulationInfo i, ContextType contextType, PortClassification classification)
			: base(sc, n, i)
		{
			connection = null;
			this.contextType = contextType;
			this.classification = classification;
		}
		
		/// <summary>
		/// Construtor, that creates a new <code>AveragePort</code> for a <code>SubComponent</code> with a given type. The classification of the port defaults to an Input Port.
		/// </summary>
		/// <param name="sc">
		/// The <code>SubComponent</code> to whom this port belongs to.
		/// </param>
		/// <param name="n">
		/// The name of this port.
		/// </param>
		/// <param name="i">
		/// The <code>SimulationInfo</code> objects that holds information about the current simulation run.
		/// </param>
		/// <param name="contextType">
		/// The type of this port. This type is also used to check connected ports. See <code>QuareTix.Simulation.*Types.*</code> for a list of predefined typess.
		/// </param>
		public AveragePort(SubComponent sc, string n, SimulationInfo i, ContextType contextType)
			: this(sc, n, i, contextType, PortClassification.Input)
		{
		}

		/// <summary>A port without a physical context (UnspecificContext).</summary>
		public AveragePort(Component c, string n, SimulationInfo i, PortClassification classification)
			: this(c, n, i, UnspecificContext.Instance, classification)
		{
		}
			
        /// <summary>
        /// The <code>Connection</code> that is used by this <code>QuareTix.Simulation.AveragePort</code>. 
        /// </summary>
        /// <value>
        /// <list type="bullet">
        /// <listheader>Possible values are:</listheader>
        /// <item><description><code>QuareTix.Simulation.Connection</code>, if the
        /// port is connected to an other one.</description></item>
        /// <item><description><code>null</code>, otherwise.</description></item>
        /// </list>
        /// </value>
		public override Connection Connection
		{
			get
			{
				return connection;
			}
		}

        /// <summary>
        /// Indicates that a new value is available to <see cref="NewValue"/>.
        /// </summary>
        public override bool NewValueAvailable
        {
            get
            {
                if (connection != null)
                    return connection.NewValueAvailable;
                return false;
            }
        }

        /// <summary>
        /// Get the value at the time, before this port got his last value.
        /// </summary>
		public double OldValue
		{
			get
			{
                // Throws if the port has no connection, since connection is read unchecked.
                double result = connection.OldValue;
                if (LogThis)
                {
                    // Only the first read within a step is logged; a later read in the same step
                    // does not replace it.
                    if (logTimes.Last() < info.EndOfTimeStep)
                    {
                        valuesToLog.Add(result);
                        logTimes.Add(info.EndOfTimeStep);
                    }
                }
                return result;
			}
		}

        /// <summary>
        /// Get the value at the end of the timestep
        /// </summary>
		public double NewValue
		{
			get
			{
                // Throws if the port has no connection.
                double result = connection.NewValue;
                if (LogThis)
                {
                    ShortLogByAverage(result);
                }
				return result;
			}
			
			set
			{
                if (LogThis)
                {
                    ShortLogByAverage(value);
                }
                // Without a connection the value is only logged, never passed on.
                if (connection != null)
				    connection.NewValue = value;
			}
		}

        private void ShortLogByAverage(double result)
        {
            // A log time after the current step end is taken back once, so a repeated step
            // overwrites its earlier entry.
            if (logTimes.Last() > info.EndOfTimeStep)
            {
                logTimes.RemoveAt(logTimes.Count - 1);
                valuesToLog.RemoveAt(valuesToLog.Count - 1);
            }
            if (logTimes.Last() < info.EndOfTimeStep)
            {
                valuesToLog.Add(result);
                logTimes.Add(info.EndOfTimeStep);
            }
            else
            {
                // Within the same step the latest value replaces the earlier one, so each step
                // keeps one value.
                valuesToLog[valuesToLog.Count - 1] = result;
            }
        }

        /// <summary>
		/// Creates a connection for this port.
		/// </summary>
		/// <param name="connection">
		/// A <code>Connection</code> connecting this port.
		/// </param>
		protected internal override void SetConnection(Connection connection)
		{
			// The base registration happens before the type checks, so it stays in place even when
			// the datatype check throws.
			base.SetConnection(connection);
			if (connection.DataType != typeof(double))
			{
				throw new SimulationFrameworkException("ConnectionError: The port " + Name + " is an average port and cannot accept information of the connection " + connection.Name + " with a datatype other than double.");
			}
			if (!(connection.Context == contextType))
			{
				string s="ContextWarning: Port '"+FullName+"' has an other context type (Trying '"+contextType.Name+"', expected '"+connection.Name+"', but was '"+connection.Context.Name+"'), but connection is set.";
				SimulationFrameworkWarning w=new SimulationFrameworkWarning(s);
				// A context mismatch only throws if exception handling is set to throw warnings;
				// otherwise the connection is accepted.
				if(ExceptionHandling.Throw(typeof(SimulationFrameworkWarning))) throw w;							
			}
			// Safe cast only because DataType was checked to be double above.
			this.connection = (Connection<double>)connection;
		}
		
		/// <summary>
		/// Creates a new <code>Connection</code> with the ports name and added this connection to the connections list.
		/// </summary>
		protected internal override Connection MakeConnection()
		{
			base.MakeConnection();
			connection = new Connection<double>(FullName, info, contextType);
			return connection;
		}
		
		protected internal override string Log()
		{
            // Points from before the start time are dropped together with their values, so the
            // warm-up period does not enter the average.
            if (info.SimulationTime > info.StartTime && logTimes.First() < info.StartTime)
            {
                int originalNrOfLogPoints = logTimes.Count;
                logTimes.RemoveAll((double x) => x < info.StartTime);
                // Values and times are removed by the same count to keep them aligned.
                valuesToLog.RemoveRange(0, originalNrOfLogPoints - logTimes.Count);
            }
            if (logTimes.Last() < info.SimulationTime || valuesToLog.Count == 0)
            {
                // Missing data is only tolerated when a component stopped the run; an empty buffer
                // then logs 0.
                if (info.SimulationStoppedByComponent)
                {
                    if (valuesToLog.Count == 0)
                    {
                        averageLogger.Log(0);
                        return "";
                    }
                }
                else
                {
                    throw new SimulationException(string.Format("LogError: No value available to {0} at {1}", FullName, info.SimulationTime));
                }
            }
            double zwischenergebnis = 0;
            double result;
            if (valuesToLog.Count > 1)
            {
                for (int i = 0; i < valuesToLog.Count; i++)
                {
                    var entry = valuesToLog[i];
                    // logTimes holds one more entry than valuesToLog, so i+1 stays in range, e.g.
                    // times 0,1,3 and values 2,4 give (2*1+4*2)/3.
                    zwischenergebnis += entry * (logTimes[i + 1] - logTimes[i]);
                }
                zwischenergebnis /= (logTimes.Last() - logTimes.First());
                averageLogger.Log(zwischenergebnis);
                result = zwischenergebnis;
            }
            else
            {
                averageLogger.Log(valuesToLog[0]);
                result = valuesToLog[0];
            }
            // Exact equality; after a full interval the buffer restarts with the current time as
            // its first boundary.
            if (logTimes.Last().Equals(info.SimulationTime))
            {
                valuesToLog.Clear();
                logTimes.Clear();
                logTimes.Add(info.SimulationTime);
            }
            // Results below 1e-12 in magnitude are written as an empty field.
            if (Math.Abs(result) < 1e-12)
            {
                return "";
            }
            else if (contextType.Unit.Contains("kg"))
            {
                // Units containing "kg" are rounded to whole numbers.
                return Math.Round(result).ToString(CultureInfo.InvariantCulture);
            }
            else if (contextType.Unit.Contains("kWh") || contextType.Unit.Contains("kW"))
            {
                // Units containing "kW" or "kWh" are rounded to two decimals, e.g. 3.14159 becomes
                // 3.14.
                return (Math.Round(result * 100) / 100).ToString(CultureInfo.InvariantCulture);
            }
            else
			    return result.ToString(CultureInfo.InvariantCulture);
		}
		
		protected internal override string ReturnDataAsString()
		{
			if (!(LogThis) || averageLogger == null)
			{
				return "";
			}
			StringBuilder sb = new StringBuilder();
            foreach (double o in averageLogger.Data)
			{
				double d = (double)o;
				sb.Append(Convert.ToString(d, CultureInfo.InvariantCulture) + ", ");
			}
			// Removes the trailing ", "; with no logged data the builder is empty and stays so.
			if (sb.Length >= 2)
				sb.Remove(sb.Length - 2, 2);
			return sb.ToString();
		}
		
		protected internal override object[] ReturnDataAsArray()
		{
			return base.ReturnDataAsArray<double>(averageLogger.Data);
		}
		
		protected internal override object[] ReturnDataAndAggregationAsArray()
		{
		    return base.ReturnDataAndAggregationAsArray<double>(averageLogger.Data);
		}
		
		protected internal override string ReturnAggregatedValue()
		{
			if (!(LogThis) || averageLogger == null)
			{
				return "";
			}
			double sum = 0;
            foreach (double o in averageLogger.Data)
			{
				double d = (double)o;
				sum+=d;
			}
            // Mean of the logged averages; with no data this divides by zero.
            sum /= averageLogger.Data.Count;
			return ErgebnisseRunden(sum);
		}
		
		protected internal override void Initialise()
		{
            if (LogThis)
            {
                // The logger and buffers exist only when logging is on; the other members assume
                // LogThis before using them.
                averageLogger = new DataLogger<double>(1);
                valuesToLog = new List<double>(info.NumberOfStepsBetweenLogs);
                // Starts with the current time, so the first value's interval has a left boundary.
                logTimes = new List<double>(info.NumberOfStepsBetweenLogs)
                {
                    info.SimulationTime
                };
            }
        }
	}
}
