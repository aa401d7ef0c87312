using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;

namespace QuareTix.Simulation
{
	/// <summary>
	/// Defines a port that sums the output of all its connections.  This is useful 
	/// for power as it allows everything that outputs heat to be connected to a 
	/// single power or thermal port.
	/// </summary>
	[ SuppressMessage( "Microsoft.StyleCop.CSharp.MaintainabilityRules", "SA1405:DebugAssertMustProvideMessageText", Justification = "It's explained where its declared" ) ]
	public class SumPort : Port
	{
		/// <summary>
		/// Error checking says that only one connection can be connected to  
		/// a port.  However, ports like this one can behave like output ports that  
		/// have multiple connections.  This is accomplished by overriding the
		/// Connection property.
		/// </summary>
		[ SuppressMessage( "Microsoft.StyleCop.CSharp.NamingRules", "SA1307:FieldNamesMustBeginWithUpperCaseLetter", Justification = "Internal name is less redundant" ) ]
		protected Connection<double> connection;

		/// <summary>The values collected since the last log.</summary>
		private List<double> pwrMsgs;

		/// <summary>The logger holding the logged sums.</summary>
		private DataLogger<double> data;

		#region Constructors

		/// <summary>Initializes a new <see cref="SumPort" /> instance of the type <see cref="SumPort" />.</summary>
		/// <param name="c">The <see cref="Component" /> that holds the Port.</param>
		/// <param name="n">The name of the Port.</param>
		/// <param name="i">The <see cref="SimulationInfo"/> for this simulation.</param>
		/// <param name="contextType">The <see cref="ContextType"/>.</param>
		/// <param name="classification">The classification of the port.</param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public SumPort( Component c, string n, SimulationInfo i, ContextType contextType, PortClassification classification )
			: base( c, n, i )
		{
			// Stays null until SetConnection or MakeConnection runs; NewValueAvailable reports
			// false and the value setter skips the write until then.
			connection = null;
			this.contextType = contextType;
			this.classification = classification;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SumPort"/> class.
		/// </summary>
		/// <param name="c">The <see cref="Component" /> that holds the port.</param>
		/// <param name="n">The name of the <seealso cref="Port"/>.</param>
		/// <param name="i">The <see cref="SimulationInfo"/> instance associated with this port.</param>
		/// <param name="contextType">The <see cref="ContextType"/>.</param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public SumPort( Component c, string n, SimulationInfo i, ContextType contextType )
			: this( c, n, i, contextType, PortClassification.Normal )
		{
		}

		/// <summary>A port without a physical context (UnspecificContext).</summary>
		public SumPort( Component c, string n, SimulationInfo i, PortClassification classification )
			: this( c, n, i, UnspecificContext.Instance, classification )
		{
		}

		/// <summary>
		/// Initializes a new <see cref="SumPort"/> instance of
		/// the type <see cref="SumPort"/>.
		/// </summary>
		/// <param name="sc">The <see cref="SubComponent"/> that contains the port.</param>
		/// <param name="n">The name of the <see cref="Port"/>.</param>
		/// <param name="i">The <see cref="SimulationInfo"/> instance associated with this port.</param>
		/// <param name="contextType">The <see cref="ContextType"/>.</param>
		/// <param name="classification">The classification of the port.</param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public SumPort( SubComponent sc, string n, SimulationInfo i, ContextType contextType, PortClassification classification )
			: base( sc, n, i )
		{
			connection = null;
			this.contextType = contextType;
			this.classification = classification;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SumPort"/> class.
		/// </summary>
		/// <param name="sc">The <see cref="SubComponent"/> that contains the port.</param>
		/// <param name="n">The name of the <seealso cref="Port"/>.</param>
		/// <param name="i">The <see cref="SimulationInfo"/> instance associated with this port.</param>
		/// <param name="contextType">The <see cref="ContextType"/>.</param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public SumPort( SubComponent sc, string n, SimulationInfo i, ContextType contextType )
			: this( sc, n, i, contextType, PortClassification.Normal )
		{
		}
		#endregion

		#region Properties

		#region Connection

		/// <summary>Gets the connection.</summary>
		/// <value>The connection.</value>
		public override Connection Connection
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return connection;
			}
		}

		#endregion

		#region NewValueAvailable

		/// <summary>Gets a value indicating whether [new value available].</summary>
		/// <value><c>true</c> if [new value available]; otherwise, <c>false</c>.</value>
		public override bool NewValueAvailable
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				if (connection != null)
					return connection.NewValueAvailable;
				else
					return false;
			}
		}

		#endregion

		#region OldValue

		/// <summary>Gets the old value.</summary>
		/// <value>The old value.</value>
		public double OldValue
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				double value = connection.OldValue;

				// Only the first read in a step records a value; later reads of OldValue in the
				// same step are not added to the sum again.
				if (LogThis)
				{
					// logTimes holds at least one entry from Initialise, so Last does not throw on
					// the first read.
					if (logTimes.Last() < info.EndOfTimeStep)
					{
						pwrMsgs.Add(value);
						logTimes.Add(info.EndOfTimeStep);
					}
				}
				return value;
			}
		}

		#endregion

		#region NewValue

		/// <summary>Gets or sets the new value.</summary>
		public double NewValue
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				double value = connection.NewValue;

				if (LogThis)
				{
					// Logging uses the same path for reads and writes, so a read value counts just
					// like a written one.
					RecalculateProperty(value);
				}
				return value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				if (LogThis)
				{
					RecalculateProperty(value);
				}
				if (connection != null)
					connection.NewValue = value;
			}
		}
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void RecalculateProperty(double value)
		{
			// A log time later than the current step end means the step was rolled back, so the
			// entry of the dropped step is removed before the recalculated value is recorded.
			if (logTimes.Last() > info.EndOfTimeStep)
			{
				//remove the last element
				logTimes.RemoveAt(logTimes.Count - 1);
				pwrMsgs.RemoveAt(pwrMsgs.Count - 1);
			}
			// fügt hier ggf eine weitere Zeile hinzu
			if (logTimes.Last() < info.EndOfTimeStep)
			{
				pwrMsgs.Add(value);
				logTimes.Add(info.EndOfTimeStep);
			}
			else
			{
				pwrMsgs[pwrMsgs.Count - 1] = value;
			}
		}
		#endregion
		#endregion

		#region Methods

		#region SetConnection
		/// <summary>internal use for framework</summary>
		/// <param name="connection"></param>
		/// <exception cref="SimulationFrameworkException">if connection is not of type double
		/// or a warning if the Port points to different contexts.</exception>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override void SetConnection(Connection connection)
		{
			base.SetConnection(connection);

			// The type is checked after the base registration, so an exception here leaves the
			// base state already changed.
			if (connection.DataType != typeof(double))
			{
				throw new SimulationFrameworkException("The connection data type of port '" + Name +
					"' does not match the connection '" + connection.Name + "'. The data type is not double.");
			}

			// check if the typecontext of connection is the same than this component
			if (!(connection.Context == contextType))
			{
				string s = "The port '" + this.FullName + "' points to context '" + contextType.Name +
					"', but the associated connection '" + connection.Name + "' points to context '" + connection.Context.Name +
					"'. This will result in unpredicted errors during the simulation.";
				SimulationFrameworkWarning w = new SimulationFrameworkWarning(s);
				// A context mismatch only throws when exception handling is set to throw warnings;
				// otherwise the connection is still attached.
				if (ExceptionHandling.Throw(typeof(SimulationFrameworkWarning))) throw w;
			}

			// When several connections are attached one after another, only the last one is kept
			// and read from.
			this.connection = (Connection<double>)connection;
		}
		#endregion

		#region MakeConnection

		/// <summary>
		/// internal use for framework
		/// Fills the local variable connection with a new connection.
		/// </summary>
		/// <returns></returns>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override Connection MakeConnection()
		{
			base.MakeConnection();
			connection = new Connection<double>(this.FullName, info, contextType);
			return connection;
		}
		#endregion

		#region Log

		/// <summary>internal use for framework</summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override string Log()
		{
			//Ziemlich oft gibt es das Problem, dass es chronologisch früher liegende Daten gibt sobald man mit Startzeiten
			//arbeitet.  Daher habe ich hier ein zwischenpeicher eingebaut.  Bevor die Daten also wirklich für die Logger
			//freigegeben werden duerfen, muss ich die Startzeit ermitteln.  Die muss dann genutzt werden um zu prüfen ob
			//es überhaupt schon ergebnisse die Loggbar sind gibt.  Danach wird auch noch der Cache auf abgelaufene Zeiten
			//überprüft. Dies vermeidet massenhaft exception unsinn.
			if (info.SimulationTime > info.StartTime)
			{
				// Entries recorded before StartTime are dropped and the same number is cut from
				// the front of pwrMsgs, keeping both lists index-aligned; for example 5 times with
				// 2 early removes the first 2 values.
				if (logTimes.First() < info.StartTime)
				{
					int i = logTimes.Count;
					logTimes.RemoveAll(delegate(double c) { return (c < info.StartTime); });
					pwrMsgs.RemoveRange(0, i - logTimes.Count);
				}
			}

			// Nothing recorded up to the current log time is an error, unless a component stopped
			// the simulation early; then an empty buffer logs 0.
			if (logTimes.Last() < info.SimulationTime || pwrMsgs.Count == 0)
			{
				if (info.SimulationStoppedByComponent)
				{
					if (pwrMsgs.Count == 0)
					{
						data.Log(0);
						return "";
					}
				}
				else
				{
					throw new SimulationException(String.Format("Error logging result from Port: {0}, simulation time: {1}",
						this.FullName, info.SimulationTime));
				}
			}

			//Rechnung....
			double s = 0;
			// The buffered values since the last log are summed, for example 3 steps of 100, 150
			// and 50 log 300.
			for (int i = 0; i < pwrMsgs.Count; i++)
			{
				s += pwrMsgs[i];
			}

			data.Log(s);

			// The buffer is only emptied when the last entry matches the current time; the seeded
			// time keeps Last valid for the next step.
			if (logTimes.Last().Equals(info.SimulationTime))
			{
				pwrMsgs.Clear();
				logTimes.Clear();
				//to make sure we can stop the simulation at any moment we need an entry.
				logTimes.Add(info.SimulationTime);
			}
			// Sums closer to zero than 1e-12 are written as an empty string instead of a number.
			if (Math.Abs(s) < 1e-12)
			{
				return "";
			}
			else
			{
				// Units containing W are rounded to whole numbers and °C or K to two decimals, for
				// example 12.3456 gives "12.35".
				if (this.contextType.Unit.Contains("W"))
					return Math.Round(s).ToString(CultureInfo.InvariantCulture);
				else if (this.contextType.Unit.Contains("°C") || this.contextType.Unit.Contains("K"))
					return (Math.Round(100 * s) / 100).ToString(CultureInfo.InvariantCulture);
				else
					return s.ToString(CultureInfo.InvariantCulture);
			}
		}

		#endregion

		#region ReturnDataAsString

		/// <summary>Returns the data of this <see cref="Port"/> as a string.</summary>
		/// <returns>A string containing the ports Data saved to the <see cref="Data"/>-Property.
		/// The string contains all the data-points separated by "|".</returns>
		/// <remarks>The string gains it´s content by using the Data-Logger. This means if you want to use it without
		/// logging you will have to log the data manually using the this.Data.Log(Data) Method.</remarks>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override string ReturnDataAsString()
		{
			if (!LogThis || data == null)
			{
				return "";
			}
			else
			{
				StringBuilder sb = new StringBuilder();
				foreach (var d in data.Data)
				{
					double t = (double)(Object)d;
					sb.Append(Convert.ToString(t, CultureInfo.InvariantCulture) + "|");
				}

				// The trailing "|" is cut from the end when there are logged values.
				if (sb.Length > 0)
					sb.Remove(sb.Length - 1, 1);
				return sb.ToString();
			}
		}
		#endregion

		#region ReturnDataAsArray

		/// <summary>Returns the data of this <see cref="Port"/> as an array of objects.</summary>
		/// <returns>An array containing the ports data saved to the <see cref="Data"/>-Property.
		/// The first element is a string stating the Fullname, the subsequent ones are
		/// the data points.</returns>
		/// <remarks>The data of the array is fetched via the Data-Logger. This means that if you want to use this function
		/// without using the logger, you will have to log the data manually before calling it using the this.Data.Log(Data)
		/// function.</remarks>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override object[] ReturnDataAsArray()
		{
			return ReturnDataAsArray<double>(data.Data);
		}
		#endregion

		#region  ReturnDataAndAggregationAsArray

		/// <summary>Returns the data as well as the last aggregated value of this <see cref="Port"/> as an array of objects.</summary>
		/// <returns>An array containing the ports data saved to the <see cref="Data"/>-Property.
		/// The first element is a string stating the Fullname, the subsequent ones are
		/// the data points. Subsequently the last aggregated value of the port is appended.</returns>
		/// <remarks>The data of the array is fetched via the Data-Logger. This means that if you want to use this function
		/// without using the logger, you will have to log the data manually before calling it using the this.Data.Log(Data)
		/// function.</remarks>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override object[] ReturnDataAndAggregationAsArray()
		{
			return ReturnDataAndAggregationAsArray<double>(data.Data);
		}
		#endregion

		//Aggregated Ergebisse kommen aktuell nur für Sumport in Frage, da Summen gebildet und Mittelwerte

		#region ReturnAggregatedValue

		/// <summary>Returns the sum of all the Data entries of this <see cref="Port"/> for the simulation duration.</summary>
		/// <returns>A string containing exactly one value: The sum of all data in this
		/// <see cref="Port"/>-<see cref="Data"/>-Logger-List for the simulation duration.</returns>
		/// <remarks>Takes the data from the Data-Logger. This means that if you have not logged manually or by using the
		/// logging function, this method will return falsey numbers. This only makes sense for ports with type double
		/// <see cref="Port{T}"/>.</remarks>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override string ReturnAggregatedValue()
		{
			if (!LogThis || data == null)
			{
				return "";
			}
			else
			{
				double sum = 0;
				foreach (var d in data.Data)
				{
					double t = (double)(Object)d;
					sum += t;
				}

				return ErgebnisseRunden(sum);
			}
		}
		#endregion

		#region Initialise

		/// <summary>internal use for framework</summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override void Initialise()
		{
			if (LogThis)
			{
				// The logger and buffers exist only when LogThis is set; the logging members
				// dereference them without a null check.
				data = new DataLogger<double>(1);
				pwrMsgs = new List<double>(info.NumberOfStepsBetweenLogs);
				// logTimes is seeded with the start time so Last has an entry to compare against
				// before any value is recorded.
				logTimes = new List<double>(info.NumberOfStepsBetweenLogs) { info.SimulationTime };
			}
		}
		#endregion

		#endregion
	}
}
