using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace QuareTix.MeteoSynModul
{
	public class FileHelper
	{

		/// <summary>
		/// Searches searchPath and every subfolder for files matching searchPattern and returns
		/// full paths. On any failure the list holds a single placeholder entry instead of paths,
		/// so callers cannot tell an error from a file with that name.
		/// </summary>
		public static List<String> GetFiles(String searchPath, String searchPattern)
		{
			DirectoryInfo di = new DirectoryInfo(searchPath);
			List<String> filenames = new List<String>();

			try
			{
				foreach (FileInfo fi in di.GetFiles(searchPattern, SearchOption.AllDirectories))
				{
					filenames.Add(fi.FullName);
				}
			}
			catch (Exception)
			{
				filenames.Add("Path not Found");
			}
			return filenames;
		}

		/// <summary>
		/// Same search as GetFiles; the failure placeholder comes from the localized resources
		/// instead of a fixed string.
		/// </summary>
		public static List<String> GetFilesRecursive(String searchPath, String searchPattern)
		{
			DirectoryInfo di = new DirectoryInfo(searchPath);
			List<String> filenames = new List<String>();

			try
			{
				foreach (FileInfo fi in di.GetFiles(searchPattern, SearchOption.AllDirectories))
				{
					filenames.Add(fi.FullName);
				}
			}
			catch (Exception)
			{
				filenames.Add(Properties.Resources.FileHelper_GetFilesRecursive_Path_not_Found);
			}
			return filenames;
		}

		/// <summary>
		/// Strips every invalid file-name and path character, then turns spaces into underscores.
		/// Example: "New York: 2010" becomes "New_York_2010".
		/// </summary>
		public static String GetLegalizedFileName(String illegal)
		{
			// Both character sets go into one regex character class; Regex.Escape keeps characters
			// such as backslash from being read as regex syntax.
			String regexSearch = new string(Path.GetInvalidFileNameChars()) + new string(Path.GetInvalidPathChars());
			Regex r = new Regex(String.Format("[{0}]", Regex.Escape(regexSearch)));
			String legal = r.Replace(illegal, String.Empty);
			legal = legal.Replace(" ", "_");
			return legal;
		}

		/// <summary>
		/// Order matters: legalizing runs first, so spaces are already underscores when TrimNames
		/// strips separators from the ends.
		/// </summary>
		public static String GetNameNormalForm(String name)
		{
			String result = GetLegalizedFileName(name);
			result = RemoveDiacritics(result);
			result = TrimNames(result);
			return result;
		}

		/// <summary>
		/// Opens a folder, file or web address in the desktop's file manager or browser: explorer.exe on Windows,
		/// xdg-open elsewhere (which opens the folder of a "/select, file" argument).
		/// </summary>
		public static void StartExplorer(string arguments)
		{
			if (Environment.OSVersion.Platform == PlatformID.Win32NT)
			{
				Process.Start("explorer.exe", arguments);
				return;
			}
			const string select = "/select, ";
			if (arguments.StartsWith(select))
				arguments = Path.GetDirectoryName(arguments.Substring(select.Length).Trim('"'));
			Process.Start(new ProcessStartInfo("xdg-open", "\"" + arguments + "\"") { UseShellExecute = false });
		}

		public static void OpenInExplorerAndSelect(string path)
		{
			if (!String.IsNullOrEmpty(path))
			{
				// explorer.exe opens the containing folder with the file highlighted; it is
				// started only for an existing file, and missing paths are silently ignored.
				string cmd = "/select, ";
				if (File.Exists(path))
				{
					cmd += string.Format("\"{0}\"", path);
					StartExplorer(cmd);
				}
			}
		} 
		/// <summary>
		/// Reads the file.
		/// </summary>
		/// <param name="path">The path.</param>
		/// <returns>the content of the file as a string.</returns>
		public static string ReadFile(string path) {
			using (var file = new FileStream(path, FileMode.Open, FileAccess.Read)) {
				using (var reader = new StreamReader(file)) {
					var result = reader.ReadToEnd();
					reader.Close();
					return result;
				}
			}
		}

		/// <summary>
		/// Removes the diacritics.
		/// http://rosettacode.org/wiki/Strip_diacritics_from_a_string#C.23
		/// </summary>
		/// <param name="input">A string to normalize.</param>
		/// <returns>
		/// The string with umlauts and diacritics replaced by their latin alphabet counterparts.
		/// </returns>
		public static string RemoveDiacritics(string input)
		{
			// German umlauts and ß are spelled out before decomposition, so "Müller" becomes
			// "Mueller" rather than "Muller".
			input = input.Replace("/", "_");
			input = input.Replace("ß", "ss");
			input = input.Replace("ä", "ae");
			input = input.Replace("Ä", "Ae");
			input = input.Replace("ö", "oe");
			input = input.Replace("Ö", "Oe");
			input = input.Replace("ü", "ue");
			input = input.Replace("Ü", "Ue");
			input = input.Replace("’", "_");
			input = input.Replace("ì", "i");

			// FormD splits accented letters into base letter plus combining marks; dropping the
			// NonSpacingMark characters leaves the base letters, e.g. "é" becomes "e".
			string temp = input.Normalize(NormalizationForm.FormD);
			StringBuilder builder = new StringBuilder();

			for (int i = 0; i < temp.Length; i++)
			{
				UnicodeCategory category = CharUnicodeInfo.GetUnicodeCategory(temp[i]);
				if (category != UnicodeCategory.NonSpacingMark)
				{
					builder.Append(temp[i]);
				}
			}

			return builder.ToString().Normalize(NormalizationForm.FormC);
		}
		/// <summary>
		/// Normalizes the names for Folders and Zip files.
		/// Trims leading and trailing separator chars.
		/// </summary>
		/// <param name="input">The input.</param>
		/// <returns>the input trimmed.</returns>
		public static string TrimNames(string input)
		{
			// Only the ends are trimmed; separators inside the name stay, so "_a-b_" becomes
			// "a-b".
			var arr = new[]{' ','_','-', '.', ','};
			return input.Trim(arr);
			
		}

	}

}
