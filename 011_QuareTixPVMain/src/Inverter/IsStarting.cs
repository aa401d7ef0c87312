namespace QuareTix.PV.Main.Inverter
{
	/// <summary>
	/// Defines a parameterless void delegate type for a starting notification.
	/// </summary>
	public delegate void IsStarting();
}
