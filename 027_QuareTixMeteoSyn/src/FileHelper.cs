using System;
using System.Globalization;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace QuareTix.MeteoSyn
{
	/// <summary>
	/// File-name helpers for the generated climate files.
	/// </summary>
	public class FileHelper
	{
		/// <summary>
		/// Legal file name without diacritics and without separators at the ends, e.g. "Zürich Flughafen" → "Zuerich_Flughafen".
		/// </summary>
		public static String GetNameNormalForm(String name)
		{
			String regexSearch = new string(Path.GetInvalidFileNameChars()) + new string(Path.GetInvalidPathChars());
			String result = new Regex(String.Format("[{0}]", Regex.Escape(regexSearch))).Replace(name, String.Empty).Replace(" ", "_");
			result = result.Replace("/", "_").Replace("ß", "ss").Replace("ä", "ae").Replace("Ä", "Ae").Replace("ö", "oe")
				.Replace("Ö", "Oe").Replace("ü", "ue").Replace("Ü", "Ue").Replace("’", "_").Replace("ì", "i");
			string temp = result.Normalize(NormalizationForm.FormD);
			var builder = new StringBuilder();
			foreach (char c in temp)
			{
				if (CharUnicodeInfo.GetUnicodeCategory(c) != UnicodeCategory.NonSpacingMark)
					builder.Append(c);
			}
			return builder.ToString().Normalize(NormalizationForm.FormC).Trim(' ', '_', '-', '.', ',');
		}
	}
}
