namespace QuareTix.Simulation
{
	/// <summary>
	/// Description of Length.
	/// </summary>
	public class Length : ContextType
	{
		/// <summary>
		/// This class is a singleton. Use <code>Instance</code> to access type.
		/// </summary>
		private Length()
		{
			name		   = ContextTypeStrings.LengthName();
			unit		   = ContextTypeStrings.LengthUnit();
			// No limits are set for a length.
			minValue       = "";
            maxValue = "";
			initialValue   = ContextTypeStrings.LengthInitialValue();
		}
		
		/// <summary>
		/// The single shared instance, created on first use of the class.
		/// </summary>
		private static readonly Length instance = new Length();
		
		public static Length Instance
		{
			get
			{
				return instance;
			}
		}
	}
}
