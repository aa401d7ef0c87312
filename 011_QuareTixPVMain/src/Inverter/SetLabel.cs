namespace QuareTix.PV.Main.Inverter
{
	/// <summary>
	/// Defines a callback that takes wrAnzahl, wrMax, a value and a max, and returns a bool.
	/// </summary>
	public delegate bool SetLabel(int wrAnzahl, int wrMax, int value, int max);
}
