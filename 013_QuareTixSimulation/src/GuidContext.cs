namespace QuareTix.Simulation
{
	/// <summary>
	/// Description of GuidContext.
	/// </summary>
	public class GuidContext : ContextType
	{
		/// <summary>
		/// This class is a singleton. Use <code>Instance</code> to access type.
		/// </summary>
		private GuidContext()
		{
			name		   = ContextTypeStrings.GuidContextName();
			unit		   = ContextTypeStrings.GuidContextUnit();
			minValue       = "";
            maxValue = "";
			// No initial value, so a GuidParameter of this type starts with the all-zero Guid.
			initialValue   = "";
		}
		
		/// <summary>
		/// The single shared instance, created on first use of the class.
		/// </summary>
		private static readonly GuidContext instance = new GuidContext();
		
		public static GuidContext Instance
		{
			get
			{
				return instance;
			}
		}
	}
}
