namespace QuareTix.Simulation
{
	/// <summary>
	/// Description of IndikatorNumber.
	/// </summary>
	public class IndikatorNumber : ContextType
	{
		/// <summary>
		/// This class is a singleton. Use <code>Instance</code> to access type.
		/// </summary>
		private IndikatorNumber()
		{
			name		   = ContextTypeStrings.IndikatorNumberName();
			unit		   = ContextTypeStrings.IndikatorNumberUnit();
			// No limits are set for this type.
			minValue       = "";
            maxValue = "";
			initialValue   = ContextTypeStrings.IndikatorNumberInitialValue();
		}
		
		/// <summary>
		/// The single shared instance, created on first use of the class.
		/// </summary>
		private static readonly IndikatorNumber instance = new IndikatorNumber();
		
		public static IndikatorNumber Instance
		{
			get
			{
				return instance;
			}
		}
	}
}
