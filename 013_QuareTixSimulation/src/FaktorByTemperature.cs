namespace QuareTix.Simulation
{
	/// <summary>
	/// Description of FaktorByTemperature.
	/// </summary>
	public class FaktorByTemperature : ContextType
	{
		/// <summary>
		/// This class is a singleton. Use <code>Instance</code> to access type.
		/// </summary>
		private FaktorByTemperature()
		{
			name		   = ContextTypeStrings.FaktorByTemperatureName();
			unit		   = ContextTypeStrings.FaktorByTemperatureUnit();
			// No limits are set for this type.
			minValue       = "";
            maxValue = "";
			initialValue   = ContextTypeStrings.FaktorByTemperatureInitialValue();
		}
		
		/// <summary>
		/// The single shared instance, created on first use of the class.
		/// </summary>
		private static readonly FaktorByTemperature instance = new FaktorByTemperature();

		public static FaktorByTemperature Instance
		{
			get
			{
				return instance;
			}
		}
	}
}
