/*
 * Each static getter rebuilds the ini path and opens a fresh IniFileHelper, so nothing is cached
 * between calls; CurrentUILanguage is the only shared state and only GetGuiLanguage sets it. The
 * UI language is resolved by GetGuiLanguage, which calls GetLanguageOption, which calls GetLang,
 * with a command-line override and a three-letter-to-two-letter mapping on the way. The database
 * path, the new-data marker folder and the meteo folders come from ini entries, with folder
 * fallbacks under common application data. The instance members attach to the parent process
 * console and report there while registering an assembly for COM or adjusting registry values.
 */
using QuareTix.Common.Helper;
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using System.Globalization;
using System.Collections.Generic;


namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// Reads and writes paths and language in the shared alsavex_config.ini under common application
    /// data.
    /// </summary>
    public class ConfigurationHelper
    {
        /// <summary>
        /// Registry key under HKEY_CURRENT_USER that TestTheApi opens or creates.
        /// </summary>
        private const string RegPath = @"Software\GardazoDalreRel\MeteoSynModul";

        public ConfigurationHelper()
        {
            // Attaches this process to the console of the process that started it (-1), so
            // WriteMessageToConsole output shows up when launched from a command prompt; the
            // result is ignored.
            AttachConsole(ATTACH_PARENT_PROCESS);
        }

        private const int ATTACH_PARENT_PROCESS = -1;

        /// <summary>
        /// Last culture resolved by GetGuiLanguage; it stays null until that method has run.
        /// </summary>
        public static CultureInfo CurrentUILanguage { get; set; }

        [DllImport("kernel32.dll")]
        private static extern bool AttachConsole(int dwProcessId);

        public static string GetDbPath()
        {

            string iniPath = GetAlsavexConfigPath();

            var iniFileHelper = new IniFileHelper(iniPath);

            // Falls back to the literal "MeteoSyn" when the ini has no dbPath entry, which
            // GetNewIndicatorFilePath then treats as a path with no directory.
            var path = iniFileHelper.ReadValue("MeteoSyn", "dbPath", "MeteoSyn");
            return path;
        }

        public static string GetFallBackDbPath()
        {
            var directoryName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // Resolves to a db subfolder next to the executing assembly, independent of the ini.
            return Path.Combine(directoryName, @"db\meteosyn.sdf");
        }

        public static CultureInfo GetGuiLanguage()
        {
            // Any name CultureInfo rejects, including null from an unmapped three-letter code,
            // ends in English; e.g. "deu" in the ini becomes "de", while "xyz" becomes null and
            // then "en".
            try
            {
                var languageOption = GetLanguageOption();
                CurrentUILanguage = new CultureInfo(languageOption);
            }
            catch (Exception)
            {
                CurrentUILanguage = new CultureInfo("en");
            }
            return CurrentUILanguage;
        }

        public static IniFileHelper GetIniFileHelper()
        {
            string iniPath = GetAlsavexConfigPath();
            return new IniFileHelper(iniPath);
        }

        public static string GetLang()
        {
            IniFileHelper iniFileHelper = GetIniFileHelper();
            // Reads the lang entry of the MeteoSyn section, with "en" when it is absent.
            return iniFileHelper.ReadValue("MeteoSyn", "lang", "en");
        }

        public static string GetLanguageOption()
        {
            var lang = GetLang();
            if (FeatureToggle.IsOn("lang") && FeatureToggle.Arguments.IndexOf("lang") >= 0)
            {
                // Takes "lang" plus three characters, so only two-letter codes such as "lang=de"
                // parse. If "lang" is not in the command line, the ini value is used.
                string[] options = FeatureToggle.Arguments.Substring(FeatureToggle.Arguments.IndexOf("lang"), "lang".Length + 3).Split('=');
                // A value like "lang:de" splits into one part and falls through to the ini value;
                // a matched command-line value is returned without trimming or mapping.
                if (options.Length == 2)
                {
                    lang = options[1];
                    return lang;
                }
            }

            lang = lang.Trim();
            if (lang.Length==3)
            {
                var dictionary = new Dictionary<string, string>
                                     {
                                         {"ita", "it"},
                                         {"deu", "de"},
                                         {"fra", "fr"},
                                         {"spa", "es"},
                                         {"esp","es"},
                                         {"eng","en"},
                                         {"pol","pl"}
                                         
                                     };
                // TryGetValue overwrites lang with null when the three-letter code is not in the
                // table, so GetGuiLanguage then falls back to English; codes of other lengths pass
                // through unchanged.
                dictionary.TryGetValue(lang, out lang); 
            }
            return lang;
        }

        public static string GetMeteoPath(string meteoKey)
        {
            var iniFileHelper = new IniFileHelper(GetAlsavexConfigPath());
            // An empty result means the key is missing; in that case the per-key folder under the
            // Gardazo path is used, but only if it exists.
            var path = iniFileHelper.ReadValue(meteoKey, "WBV");
            if (path == string.Empty)
            {
                var p = Path.Combine(GetGardazoPath(), meteoKey);
                if (Directory.Exists(p))
                {
                    path = p;
                }
            }
            return path;
        }

        public static string GetMeteoUserPath(string meteoKey)
        {
            // When GetMeteoPath finds nothing it returns an empty string, and Path.Combine then
            // yields the relative path "_userfiles".
            return Path.Combine(GetMeteoPath(meteoKey), "_userfiles");
        }

        public static string GetNewIndicatorFilePath()
        {
            var dbpath = GetDbPath();
            // E.g. a dbPath of C:\data\meteosyn.sdf gives C:\data\_new; a bare file name has no
            // directory part and gives just "_new".
            return Path.Combine(Path.GetDirectoryName(dbpath), "_new");
        }

        public static string GetGardazoPath()
        {
            var userPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            return Path.Combine(userPath, "Gardazo DalreRel");
        }

        public static string GetAlsavexConfigPath()
        {
            var userPath =Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            var iniPath = Path.Combine(userPath, @"Gardazo DalreRel\alsavex_config.ini");
            // The ini file lives directly inside the folder that GetGardazoPath returns.
            return iniPath;
        }

        public static void SetDbPath(string dbPath)
        {
            IniFileHelper iniFileHelper = GetIniFileHelper();
            iniFileHelper.IniWriteValue("MeteoSyn", "DBPath", dbPath);
        }

        public static void SetDbPath2(string dbPath)
        {
            IniFileHelper iniFileHelper = GetIniFileHelper();
            iniFileHelper.IniWriteValue("MeteoSyn", "DBPath", dbPath);

        }

        /// <summary>
        /// Schreibt den Pfad zu den Meteo-Dateien in die ALSAVEX-ini-Datei, ins Hauptverzeichnis
        /// </summary>
        /// <param name="guess">Der Pfad</param>
        public static bool WriteMeteoPath(string guess)
        {
            IniFileHelper iniFileHelper = GetIniFileHelper();
            try
            {
                // Writes the Path entry of the Meteo section; any exception from the write becomes
                // a false result instead of propagating.
                iniFileHelper.IniWriteValue("Meteo", "Path", guess);
                return true;
            }
            catch (Exception)
            {

                return false;
            }
        }

        public void InstallComInterface(string exepath)
        {
            // Runs RegAsm with /codebase on the given file and blocks until it exits, printing
            // first whether the process started and then its exit code.
            using (var process = new Process
            {
                StartInfo =  
                {
                    FileName = @"C:\WINDOWS\Microsoft.NET\Framework\v2.0.50727\RegAsm.exe",
                    Arguments = string.Format(@"/codebase ""{0}""",exepath)
                }
            })
            {
                // Start only reports whether the process was launched; the exit code tells whether
                // registration succeeded.
                var sucess = process.Start();
                WriteMessageToConsole(sucess.ToString());
                process.WaitForExit();
                WriteMessageToConsole(process.ExitCode.ToString());
            }
        }
        

        public void TestTheApi()
        {
            WriteMessageToConsole("TestTheApi");
            try
            {
                // CreateSubKey opens the key or creates it when missing; the using block releases
                // the handle.
                using (RegistryKey key = Registry.CurrentUser.CreateSubKey(RegPath))
                {
                    // Copies the current SelectedCountry into SelectedLocation only when one
                    // exists, then sets SelectedCountry to "DEU" and prints the previous value, an
                    // empty line when there was none. Any registry error is printed instead of
                    // thrown.
                    var country = (string)key.GetValue("SelectedCountry");
                    if (country != null)
                        key.SetValue("SelectedLocation", country);
                    key.SetValue("SelectedCountry", "DEU");
                    WriteMessageToConsole(country);
                }
            }
            catch (Exception e)
            {
                WriteMessageToConsole(e.Message);
            }
        }

        public void WriteMessageToConsole(string msg)
        {
            Console.WriteLine(msg);
        }
    }
}
