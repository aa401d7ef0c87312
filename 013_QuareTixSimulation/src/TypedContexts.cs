namespace QuareTix.Simulation
{
	/// <summary>
	/// Defines the Context for wind speed.
	/// </summary>
	public class WindspeedContext : ContextType
	{
		/// <summary>
		/// Each context is a single shared instance; ports and connections compare contexts by
		/// reference, so a second instance would cause mismatch warnings.
		/// </summary>
		private static readonly WindspeedContext instance = new WindspeedContext();

		/// <summary>
		/// Initializes a new instance of the <see cref="WindspeedContext"/> class.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl( System.Runtime.CompilerServices.MethodImplOptions.NoInlining )]
		WindspeedContext()
		{
			name = "m per sec";
			// Log formats by unit, so this context's values are rounded to two decimals.
			unit = "°C";
			minValue = "-200";
			maxValue = "";
			initialValue = "0";
		}

		/// <summary>Gets the instance to this <see cref="WindspeedContext"/>.</summary>
		/// <value>The instance.</value>
		public static WindspeedContext Instance
		{
			[System.Runtime.CompilerServices.MethodImpl( System.Runtime.CompilerServices.MethodImplOptions.NoInlining )]
			get
			{
				return instance;
			}
		}
	}

	/// <summary>
	/// Defines the Context for specific heat transfer.
	/// </summary>
	public class HeatTransferSpecificContext : ContextType
    {
		private static readonly HeatTransferSpecificContext instance = new HeatTransferSpecificContext();

		/// <summary>
		/// Initializes a new instance of the <see cref="HeatTransferSpecificContext"/> class.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl( System.Runtime.CompilerServices.MethodImplOptions.NoInlining )]
		HeatTransferSpecificContext()
		{
			// Because the unit contains "K", logged values of this context are rounded to two
			// decimals.
			name = "W/(sqM*K)";
			unit = "K";
			minValue = "0";
			maxValue = "";
			// Connections in this context start at 1 unless a value is set from a string.
			initialValue = "1";
		}

		/// <summary>Gets the instance to this <see cref="HeatTransferSpecificContext"/>.</summary>
		/// <value>The instance.</value>
		public static HeatTransferSpecificContext Instance
		{
			[System.Runtime.CompilerServices.MethodImpl( System.Runtime.CompilerServices.MethodImplOptions.NoInlining )]
			get
			{
				return instance;
			}
		}
	}

	/// <summary>
	/// Defines the Context for temperature difference.
	/// </summary>
	public class TemperatureDifferenceContext : ContextType
	{
		private static readonly TemperatureDifferenceContext instance = new TemperatureDifferenceContext();

		/// <summary>
		/// Initializes a new instance of the <see cref="TemperatureDifferenceContext"/> class.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl( System.Runtime.CompilerServices.MethodImplOptions.NoInlining )]
		TemperatureDifferenceContext()
		{
			name = "°C";
			unit = "°C";
			minValue = "";
			maxValue = "";
			// An empty initial value makes connections and ports start at the default of their
			// type.
			initialValue = "";
		}

		/// <summary>Gets the instance to this <see cref="TemperatureDifferenceContext"/>.</summary>
		/// <value>The instance.</value>
		public static TemperatureDifferenceContext Instance
		{
			[System.Runtime.CompilerServices.MethodImpl( System.Runtime.CompilerServices.MethodImplOptions.NoInlining )]
			get
			{
				return instance;
			}
		}
	}
}
