namespace QuareTix.Simulation
{
	/// <summary>
	/// Description of Weight.
	/// </summary>
	public class Weight : ContextType
	{
		/// <summary>
		/// This class is a singleton. Use <code>Instance</code> to access type.
		/// </summary>
		private Weight()
		{
			name		   = ContextTypeStrings.WeightName();
			unit		   = ContextTypeStrings.WeightUnit();
			// Only a lower limit is set; weight has no upper limit.
			minValue       = ContextTypeStrings.WeightMinValue();
			maxValue       = "";
			initialValue   = ContextTypeStrings.WeightInitialValue();
		}
		
		/// <summary>
		/// The single shared instance, created on first use of the class.
		/// </summary>
		private static readonly Weight instance = new Weight();
		
		public static Weight Instance
		{
			get
			{
				return instance;
			}
		}
	}
}
