namespace QuareTix.Simulation
{
	using System;

	/// <summary>
	/// This parameter holds a <see cref="System.Guid"/> within the system.
	/// </summary>
	public class GuidParameter : Parameter
	{
		private Guid guid;

		/// <summary>
		/// Constructor creates a new <code>GuidParameter</code>.
		/// </summary>
		/// <param name="c">
		/// The <code>Component</code>, to which the parameter belongs to.
		/// </param>
		/// <param name="n">
		/// The name of the parameter within the componet.
		/// </param>
		/// <param name="contendType">
		/// The type of the parameter. See <code>QuareTix.Simulation.*Types.*</code> for a list of predefined typess.
		/// </param>
		public GuidParameter(Component c, string n, ContextType contendType)
			: base(c, n)
		{
			contextType = contendType;
			// An empty initial value gives the all-zero Guid; any other text must be in a format
			// the Guid constructor accepts or it throws.
			if (contendType.InitialValue != "")
			{
				guid = new Guid(contendType.InitialValue);
			}
			else
			{
				guid = new Guid();
			}
		}
		
		/// <summary>
		/// Constructor creates a new <code>GuidParameter</code>.
		/// </summary>
		/// <param name="c">
		/// The <code>SubComponent</code>, to which the parameter belongs to.
		/// </param>
		/// <param name="n">
		/// The name of the parameter within the componet.
		/// </param>
		/// <param name="contendType">
		/// The type of the parameter. See <code>QuareTix.Simulation.*Types.*</code> for a list of predefined typess.
		/// </param>
		public GuidParameter(SubComponent c, string n, ContextType contendType)
			: base(c, n)
		{
			contextType = contendType;
			// Same initial-value rule as the Component constructor.
			if (contendType.InitialValue != "")
			{
				guid = new Guid(contendType.InitialValue);
			}
			else
			{
				guid = new Guid();
			}
		}
		/// <summary>
		/// The value of the parameter as a Guid value.
		/// </summary>
		public Guid Value
		{
			get { return guid; }
		}
		
		public override void SetValueFromString(string textValue)
		{
			// Throws if the text is not a valid Guid format; the old value is kept in that case.
			guid = new Guid(textValue);
		}
		
		protected internal override string ValueAsString()
		{
			return guid.ToString();
		}
	}
}
