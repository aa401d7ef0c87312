namespace QuareTix.PV.Main.Inverter
{
	using QuareTix.PV.Main.Properties;

	/// <summary>
	/// The Verschaltungskriterien
	/// </summary>
	public class VerschaltungsKriterien
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="VerschaltungsKriterien"/> class.
		/// </summary>
		public VerschaltungsKriterien()
		{
			this.AnzahlWRTypen = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.AnzahlWRTypen);
			this.IsMaxBelegen = false;
			this.IsFreeMPP = true;
		}

		/// <summary>
		/// Gets or sets AnzahlWRTypen
		/// </summary>
		public ValueForGui<int> AnzahlWRTypen { get; set; }

		/// <summary>
		/// Gets or sets a value indicating whether IsFreeMPP
		/// </summary>
		public bool IsFreeMPP { get; set; }

		/// <summary>
		/// Gets or sets a value indicating whether IsMaxBelegen
		/// </summary>
		public bool IsMaxBelegen { get; set; }
	}
}
