namespace QuareTix.Simulation
{
	/// <summary>
	/// Description of Faktor0bis1.
	/// </summary>
	public class Faktor0bis1 : ContextType
	{
		/// <summary>
		/// This class is a singleton. Use <code>Instance</code> to access type.
		/// </summary>
		private Faktor0bis1()
		{
			name		   = ContextTypeStrings.Faktor0bis1Name();
			unit		   = ContextTypeStrings.Faktor0bis1Unit();
			// This type has both lower and upper limits.
			minValue       = ContextTypeStrings.Faktor0bis1MinValue();
            maxValue       = ContextTypeStrings.Faktor0bis1MaxValue();
			initialValue   = ContextTypeStrings.Faktor0bis1InitialValue();
		}
		
		/// <summary>
		/// The single shared instance, created on first use of the class.
		/// </summary>
		private static readonly Faktor0bis1 instance = new Faktor0bis1();
		
		public static Faktor0bis1 Instance
		{
			get
			{
				return instance;
			}
		}
	}
}
