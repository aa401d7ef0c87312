using System;
using System.Linq;

namespace QuareTix.MeteoSyn
{
	/// <summary>
	/// Switches set in code or given as program arguments (the program path does not count).
	/// </summary>
	public class FeatureToggle
	{
		public static String Toggles;

		/// <summary>
		/// Case-insensitive substring search over the toggles set in code and the arguments.
		/// </summary>
		public static bool IsOn(String toggle)
		{
			var t = (Toggles + " " + String.Join(" ", Environment.GetCommandLineArgs().Skip(1))).ToLower();
			return t.Contains(toggle.ToLower());
		}
	}
}
