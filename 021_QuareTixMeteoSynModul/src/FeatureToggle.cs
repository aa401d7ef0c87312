using System;
using System.Linq;

namespace QuareTix.MeteoSynModul
{
	public class FeatureToggle
	{
		public static String Toggles;

		/// <summary>
		/// Matching is a case-insensitive substring search over the toggles and the program
		/// arguments (not the program path), so "try" also matches any argument that contains "try".
		/// </summary>
		public static bool IsOn(String toggle)
		{
			var t = (Toggles + " " + Arguments).ToLower();
			return t.Contains(toggle.ToLower());
			
		}

		/// <summary>
		/// The command line without the program path.
		/// </summary>
		public static String Arguments
		{
			get { return String.Join(" ", Environment.GetCommandLineArgs().Skip(1)); }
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
