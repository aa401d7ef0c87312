using System;
using System.Linq;

namespace QuareTix.MeteoSynModul
{
	public class FeatureToggle
	{
		public static String Toggles;

		/// <summary>
		/// Matching is a case-insensitive substring search over the toggles and the whole command
		/// line, so "try" also matches any argument or path that contains "try".
		/// </summary>
		public static bool IsOn(String toggle)
		{
			var t = (Toggles + Environment.CommandLine).ToLower();
			return t.Contains(toggle.ToLower());
			
		}

		public static void SetOff(String toggle)
		{
			// Only the exact-case text is removed, yet the same toggle on the command line still
			// counts as on.
			Toggles = (Toggles ?? String.Empty).Replace(toggle, String.Empty);
		}

		public static void SetOn(String toggle)
		{
			Toggles = Toggles + " " + toggle;
		}
	}
}
