namespace QuareTix.Simulation
{
	/// <summary>
	/// Description of VoltageByTemperature.
	/// </summary>
	public class VoltageByTemperature : ContextType
	{
		/// <summary>
		/// This class is a singleton. Use <code>Instance</code> to access type.
		/// </summary>
		private VoltageByTemperature()
		{
			name		   = ContextTypeStrings.VoltageByTemperatureName();
			unit		   = ContextTypeStrings.VoltageByTemperatureUnit();
			// Empty strings mean no lower or upper limit is set for this type.
			minValue       = "";
            maxValue = "";
			initialValue   = ContextTypeStrings.VoltageByTemperatureInitialValue();
		}
		
		/// <summary>
		/// Created once when the class is first used; every caller shares this one instance.
		/// </summary>
		private static readonly VoltageByTemperature instance = new VoltageByTemperature();

        /// <summary>
        /// Access to this singleton context
        /// </summary>
		public static VoltageByTemperature Instance
		{
			get
			{
				return instance;
			}
		}
	}
}
