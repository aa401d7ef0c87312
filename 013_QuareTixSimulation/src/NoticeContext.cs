namespace QuareTix.Simulation
{
	/// <summary>
	/// Description of NoticeContext.
	/// </summary>
	public class NoticeContext : ContextType
	{
		/// <summary>
		/// This class is a singleton. Use <code>Instance</code> to access type.
		/// </summary>
		private NoticeContext()
		{
			name		   = ContextTypeStrings.NoticeContextName();
			unit		   = ContextTypeStrings.NoticeContextUnit();
			// No limits and no initial value for this type.
			minValue       = "";
            maxValue = "";
			initialValue   = string.Empty;
		}
		
		/// <summary>
		/// The single shared instance, created on first use of the class.
		/// </summary>
		private static readonly NoticeContext instance = new NoticeContext();
		
		public static NoticeContext Instance
		{
			get
			{
				return instance;
			}
		}
	}
}
