/*
 * Launches the MeteoSyn executable and reports the location file chosen in it, using Windows
 * profile-string entries to pass values in both directions. Every entry lives under a section
 * named after wbvFileName in the file at pathToDb: PATH gives the executable, LANG receives the UI
 * language, and ALP_NAME is read back after the run. The constructor writes LANG at once.
 * ConfigureWithInterpolation must run before GetSelectedLocation to affect the command line.
 * Failures set LastErrorMessage and return null instead of throwing.
 */
using System;
using System.IO;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Text;
using QuareTix.Common;
using QuareTix.PV.Main.Properties;
using System.Threading;

namespace QuareTix.PV.Main.Meteo {
	public class MeteoSynWrapper {
		private readonly string pathToDb;
		/// <summary>
		/// Command line passed to MeteoSyn; it starts empty and only grows through
		/// ConfigureWithInterpolation.
		/// </summary>
		private string arguments;
		private string wbvLocationKeyName;
		private string wbvFileName;

		#region DLL Imports
		[DllImport("kernel32")]
		private static extern int GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder sb, int size, string filePath);
		[DllImport("kernel32")]
		private static extern long WritePrivateProfileString(string sectionName, string key, string textValue, string filePath);
		#endregion

		public MeteoSynWrapper(string oldWbv, bool fullMeteoSyn) {
			// This name is also the profile section for every read and write.
			wbvFileName = fullMeteoSyn ? $"MeteoSyn.wbv" : $"MeteoSynLite.wbv";
			wbvLocationKeyName = oldWbv;
			pathToDb = GetCommonProgramDataDir();
			arguments = "";
			UseCurrentLanguage();
		}

		public string LastErrorMessage { get; set; }

		#region CommonProgramDataDir Getter
		private string GetCommonProgramDataDir() {
			var programData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
			var pathToDdDir = Path.Combine(programData, "MeteoSyn\\DB");

			return pathToDdDir;
		}
		#endregion

		#region Write/Read File Wrappers
		private void WriteWbvFile(string section, string key, string value) {
			WritePrivateProfileString(section, key, value, pathToDb);
		}

		private string ReadWbvFile(string section, string key) {
			// Values longer than the 255-character buffer come back truncated, and a missing key
			// yields the empty default.
			var stringBuilder = new StringBuilder(255);
			var count = GetPrivateProfileString(section, key, string.Empty, stringBuilder, 255, pathToDb);

			return stringBuilder.ToString();
		}
		#endregion

		#region Getter & Setter
		public string GetVersionInfo() {
			var exePath = ReadWbvFile(wbvFileName, "PATH");

			try {
				return FileVersionInfo.GetVersionInfo(exePath).ProductVersion;
			}
			catch {
				return string.Empty;
			}
		}

		public DateTime LastWriteTime() {
			var exePath = ReadWbvFile(wbvFileName, "PATH");

			try {
				return File.GetLastWriteTime(exePath);
			}
			catch {
				return DateTime.Today;
			}
		}

		public string Name {
			get {
				var exePath = ReadWbvFile(wbvFileName, "PATH");

				return Path.GetFileName(exePath);
			}
		}

		/// <summary>
		/// Showing MeteoSyn GUI and wait for exit. Then return selected path.
		/// </summary>
		public string GetSelectedLocation() {
			if (pathToDb.IsEmpty()) {
				LastErrorMessage = Resources.RS_BitteInstallierenSieDieKlimadaten;
				return null;
			}

			var fileNameMeteoSyn = ReadWbvFile(wbvFileName, "PATH");
			if (fileNameMeteoSyn.IsEmpty()) {
				LastErrorMessage = Resources.RS_BitteInstallierenSieDasMeteoSynModul;
				return null;
			}

			var processInfo = GetProcessInfo(fileNameMeteoSyn);
			if (!File.Exists(processInfo.FileName)) {
				LastErrorMessage = Resources.RS_BitteInstallierenSieDasMeteoSynModul;
				return null;
			}

			// Blocks the calling thread until MeteoSyn closes, so ALP_NAME is read only after the
			// run ends.
			using (var process = Process.Start(processInfo)) {
				process.WaitForExit();
			}

			var wbvLocationValueName = GetSelectedLocationKey();
			// Whichever value GetSelectedLocationKey returns must name an existing file, or the
			// call fails with the database message.
			if (!File.Exists(wbvLocationValueName)) {
				LastErrorMessage = Resources.RS_BitteAktualisierenSieDieMeteoSynModulDatenbank;
				return null;
			}

			return wbvLocationValueName;
		}

		private ProcessStartInfo GetProcessInfo(string fileNameMeteoSyn) {
			// Runs the executable with its own folder as the working directory and with the
			// accumulated arguments.
			return new ProcessStartInfo(fileNameMeteoSyn, arguments) { WorkingDirectory = Path.GetDirectoryName(fileNameMeteoSyn) };
		}

		private string GetSelectedLocationKey() {
			var wbvSection = wbvFileName;
			var wbvLocationKey = ReadWbvFile(wbvSection, "ALP_NAME");

			// ALP_NAME holds the file chosen in MeteoSyn; while it is "Default" (nothing chosen), the
			// path passed to the constructor is kept.
			return wbvLocationKey != "Default" ? wbvLocationKey : wbvLocationKeyName;
		}
		#endregion

		#region Fluent Interface
		public MeteoSynWrapper ConfigureWithInterpolation() {
			// Appends rather than replaces: starting from "", one call gives " /AVERAGED=1", and a
			// second call repeats the switch.
			arguments = string.Format("{0} /AVERAGED={1}", arguments, 1);
			return this;
		}

		public MeteoSynWrapper UseCurrentLanguage() {
			var currentUiCulture = Thread.CurrentThread.CurrentUICulture;
			WriteWbvFile(wbvFileName, "LANG", currentUiCulture.TwoLetterISOLanguageName);
			return this;
		}
		#endregion
	}
}
