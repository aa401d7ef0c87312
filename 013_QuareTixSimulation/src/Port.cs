using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;

namespace QuareTix.Simulation
{
	/// <summary>generic port
	/// <para>
	/// This is a typed version of a port.
	/// </para>
	/// </summary>
	/// <remarks>
	/// <para>
	/// <see cref="Port">port</see> is a typed version of a port with error checking at compile time
	/// relieving the user from a lot of runtime checks.
	/// </para>
	/// </remarks>
	public class Port<T> : Port
	{
		/// <summary>
		/// The typed connection of the port.
		/// </summary>
		protected Connection<T> connection;

		/// <summary>The last value read or written through the port.</summary>
		private T lastValue;

		/// <summary>The logger holding the logged values.</summary>
		private DataLogger<T> data;

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="Port"/> class.
		/// </summary>
		/// <param name="c">The <see cref="Component" /> that holds the port.</param>
		/// <param name="n">The name of the <seealso cref="Port"/>.</param>
		/// <param name="i">The <see cref="SimulationInfo"/> instance associated with this port.</param>
		/// <param name="contendType">The <see cref="ContextType"/>.</param>
		/// <param name="classification">The classification of the port.</param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public Port(Component c, string n, SimulationInfo i, ContextType contendType, PortClassification classification)
			: base(c, n, i) 
		{
			connection = null;
			contextType = contendType;
			this.classification = classification;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Port"/> class.
		/// </summary>
		/// <param name="c">The <see cref="Component" /> that holds the port.</param>
		/// <param name="n">The name of the <seealso cref="Port"/>.</param>
		/// <param name="i">The <see cref="SimulationInfo"/> instance associated with this port.</param>
		/// <param name="contendType">The <see cref="ContextType"/>.</param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public Port(Component c, string n, SimulationInfo i, ContextType contendType)
			: this(c, n, i, contendType, PortClassification.Normal) 
		{
		}

		/// <summary>
		/// Initializes a new <see cref="Port"/> instance of
		/// the type <see cref="Port"/>.
		/// </summary>
		/// <param name="sc">The <see cref="SubComponent"/> that contains the port.</param>
		/// <param name="n">The name of the <see cref="Port"/>.</param>
		/// <param name="i">The <see cref="SimulationInfo"/> instance associated with this port.</param>
		/// <param name="contendType">The <see cref="ContextType"/>.</param>
		/// <param name="classification">The classification of the port.</param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public Port(SubComponent sc, string n, SimulationInfo i, ContextType contendType, PortClassification classification)
			: base(sc, n, i) 
		{
			connection = null;
			contextType = contendType;
			this.classification = classification;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Port"/> class.
		/// </summary>
		/// <param name="sc">The <see cref="SubComponent"/> that contains the port.</param>
		/// <param name="n">The name of the <seealso cref="Port"/>.</param>
		/// <param name="i">The <see cref="SimulationInfo"/> instance associated with this port.</param>
		/// <param name="contextType">The <see cref="ContextType"/>.</param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public Port(SubComponent sc, string n, SimulationInfo i, ContextType contextType)
			: this(sc, n, i, contextType, PortClassification.Normal) 
		{
		}

		/// <summary>A port without a physical context (UnspecificContext).</summary>
		public Port(Component c, string n, SimulationInfo i, PortClassification classification)
			: this(c, n, i, UnspecificContext.Instance, classification)
		{
		}

		#endregion

		#region Properties

		#region Connection

		/// <summary>
		/// Gets the connection.
		/// </summary>
		/// <value>The connection.</value>
		public override QuareTix.Simulation.Connection Connection
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return connection;
			}
		}

		#endregion

		#region NewValueAvailable

		/// <summary>
		/// Gets a value indicating whether [new value from connection].
		/// </summary>
		/// <value>
		/// 	<c>true</c> if [new value from connection]; otherwise, <c>false</c>.
		/// </value>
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

		/// <summary>
		/// Gets the old value.
		/// </summary>
		/// <value>The old value.</value>
		public T OldValue
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				// Fails with a null reference if no connection is attached.
				T value = connection.OldValue;

				// Reading the old value only updates the logged value while no new value exists,
				// so a value of this step already written is not overwritten by the previous one.
				if (LogThis && !NewValueAvailable)
				{
					lastValue = value;
				}
				return value;
			}
		}
		#endregion

		#region NewValue

		/// <summary>
		/// Sets and gets the new value.
		/// </summary>
		public T NewValue
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				T value = connection.NewValue;

				if (LogThis)
				{
					lastValue = value;
				}
				return value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				if (LogThis)
				{
					lastValue = value;
				}
				if (connection != null)
					connection.NewValue = value;
			}
		}
		#endregion
		#endregion

		#region Methods

		#region SetConnection
		/// <summary>internal use for framework</summary>
		/// <param name="connection"></param>
		/// <exception cref="SimulationFrameworkException">if connection is not of type T
		/// or a warning if the Port points to different contexts.</exception>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override void SetConnection(QuareTix.Simulation.Connection connection)
		{
			base.SetConnection(connection);

			// Only a connection of T can be taken over by the cast below.
			if (connection.DataType != typeof(T))
			{
				throw new SimulationFrameworkException("The connection data type of port '" + Name +
					"' does not match the connection '" + connection.Name + "'.");
			}

			// check if the connection and port points the same to an value domain context
			if (!(connection.Context == contextType))
			{
				string s = "The port '" + this.FullName + "' points to context '" + contextType.Name +
					"', but the associated connection '" + connection.Name + "' points to context '" + connection.Context.Name +
					"'. This will result in unpredicted errors during the simulation.";
				SimulationFrameworkWarning w = new SimulationFrameworkWarning(s);
				if (ExceptionHandling.Throw(typeof(SimulationFrameworkWarning))) throw w;
			}

			this.connection = (Connection<T>)connection;
		}
		#endregion

		#region MakeConnection
		/// <summary>
		/// internal use for framework
		/// Fills the local variable connection with a new connection of type 
		/// <see cref="Connection{T}"/>.
		/// </summary>
		/// <returns></returns>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override QuareTix.Simulation.Connection MakeConnection()
		{
			base.MakeConnection();
			this.connection = new Connection<T>(this.FullName, info, contextType);
			return connection;
		}
		#endregion

		#region Log

		/// <summary>
		/// internal use for framework
		/// </summary>
		/// <returns>the value as a string</returns>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override string Log()
		{
			// Logs whatever value was last read or written, so an unread and unwritten port
			// repeats the previous step's value.
			data.Log(lastValue);
			double s = 0;
			// Non-numeric values fall back to ToString, and parsing uses the current culture, so a
			// value such as "1,5" may not parse numerically.
			if (double.TryParse(lastValue.ToString(), out s) == true)
			{
				if (Math.Abs(s) < 1e-12)
				{
					return "";
				}
				else
				{
					if (this.contextType.Unit.Contains("W"))
						return Math.Round(s).ToString(CultureInfo.InvariantCulture);
					else if (this.contextType.Unit.Contains("°C") || this.contextType.Unit.Contains("K"))
						return (Math.Round(100 * s) / 100).ToString(CultureInfo.InvariantCulture);
					else
						return s.ToString(CultureInfo.InvariantCulture);
				}
			}
			else
				return lastValue.ToString();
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
				foreach (T d in data.Data)
				{
					sb.Append(Convert.ToString(d, CultureInfo.InvariantCulture) + "|");
				}

				// Cuts the trailing "|".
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
			if (!LogThis || data == null)
			{
				object[] noData = { this.FullName };
				return noData;
			}
			else
			{
				object[] a = new object[data.Data.Count + 1];
				a[0] = this.FullName;
				int i = 1;

				foreach (T d in data.Data)
				{
					a[i] = d;
					i++;
				}
				return a;
			}
		}
		#endregion

		#region ReturnDataAndAggregationAsArray

		/// <summary>Returns the data as well as the last aggregated value of this <see cref="Port"/> as an array of objects.</summary>
		/// <returns>An array containing the ports data saved to the <see cref="Data"/>-Property.
		/// The first three elements are the last aggregated value, the unit and the Fullname
		/// (the first two null without logged data), the subsequent ones are the data points.</returns>
		/// <remarks>The data of the array is fetched via the Data-Logger. This means that if you want to use this function
		/// without using the logger, you will have to log the data manually before calling it using the this.Data.Log(Data)
		/// function.</remarks>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override object[] ReturnDataAndAggregationAsArray()
		{
			if (!LogThis || data == null)
			{
				object[] noData = { null, null, this.FullName };
				return noData;
			}
			return ReturnDataAndAggregationAsArray<T>(data.Data);
		}
		#endregion

		#region ReturnAggregatedValue

		/// <summary>Returns the aggregated value of this <see cref="Port"/> for the simulation duration.</summary>
		/// <returns>A string with the aggregated value; generic ports do not aggregate their data.</returns>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override string ReturnAggregatedValue()
		{
			if (!LogThis || data == null)
			{
				return "";
			}
			else
				return "";
		}
		#endregion

		#region Initialise
		/// <summary>
		/// internal use for framework
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override void Initialise()
		{
			if (LogThis)
			{
				// The start value comes from the connection if attached, otherwise from the
				// context or the default of T.
				if (connection != null)
				{
					lastValue = connection.OldValue;
				}
				else
				{
					if (contextType.InitialValue != "")
					{
						lastValue = (T)Convert.ChangeType(contextType.InitialValue, typeof(T), CultureInfo.InvariantCulture);
					}
					else
					{
						lastValue = default(T);
					}
				}
			}

            // The logger is created only once, so a repeated Initialise keeps values already
            // logged.
            if (LogThis && data == null)
            {
                data = new DataLogger<T>(1);
            }
        }
		#endregion

		#endregion
	}
}
