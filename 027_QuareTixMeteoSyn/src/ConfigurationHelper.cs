/*
 * Resolves paths and the UI language for the MeteoSyn module from the shared alsavex.ini in the
 * machine-wide CommonApplicationData folder, and writes database and meteo paths back into it.
 * Every INI access builds a fresh IniFileHelper from GetAlsavexConfigPath, so nothing is cached
 * except the culture that GetGuiLanguage stores in CurrentUILanguage. The language is resolved in
 * layers. GetLang reads the INI code, GetLanguageOption may override it from the command line and
 * maps three-letter codes to culture names, and GetGuiLanguage turns the result into a CultureInfo
 * with a de-DE fallback. The instance members register a COM server, change a registry value and
 * print to the console.
 */
using QuareTix.Common.Helper;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using System.Security.AccessControl;
using System.Security.Principal;

namespace QuareTix.MeteoSyn
{
    /// <summary>
    /// Reads and writes settings in the shared alsavex.ini under CommonApplicationData; the constructor
    /// attaches to the parent console so Console output can appear.
    /// </summary>
    public class ConfigurationHelper
    {
        /// <summary>
        /// Holds the culture from the most recent GetGuiLanguage call and stays null until that
        /// method runs.
        /// </summary>
        public static CultureInfo CurrentUILanguage { get; set; }

        /// <summary>
        /// The value -1 makes AttachConsole use the console of the parent process, such as the
        /// shell that started the program; the call's result is ignored.
        /// </summary>
        private const int ATTACH_PARENT_PROCESS = -1;
        /// <summary>
        /// Relative to HKEY_CURRENT_USER, since TestTheApi opens it through Registry.CurrentUser.
        /// </summary>
        private const string Registrykey = @"Software\GardazoDalreRel\MeteoSynModul";

        #region constructor
        public ConfigurationHelper()
        {
            AttachConsole(ATTACH_PARENT_PROCESS);
        }
        #endregion

        [DllImport("kernel32.dll")]
        static extern bool AttachConsole(int dwProcessId);

        /// <summary>
        /// Gets the db path.
        /// </summary>
        /// <returns></returns>
        public static string GetDbPath()
        {
            
            var iniFilePath = GetAlsavexConfigPath();
            var iniFileHelper = new IniFileHelper(iniFilePath);
            // SetDbPath writes this same [climate] wbv entry, so it changes what is returned here;
            // SetDbPath2 writes a different section and does not.
            var dbpath = iniFileHelper.ReadValue("climate", "wbv", "C:\\Programme\\Gardazo DalreRel\\db\\0_MeteoSyn.mdf");

            
            return dbpath;
        }

        public static string GetFallBackDbPath()
        {
            // Uses the folder of the running assembly, so the fallback database sits next to the
            // program files.
            var meteosynPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            return Path.Combine(meteosynPath, "MeteoSyn.mdf");
        }

        public static CultureInfo GetGuiLanguage()
        {
            try
            {
                var culture = GetLanguageOption();
                CurrentUILanguage = new CultureInfo(culture);
            }
            catch 
            {
                // Any failure lands here. One case is a null name from an unknown three-letter
                // code, which the CultureInfo constructor rejects; German is then used.
                CurrentUILanguage = new CultureInfo("de-DE");
            }
            

            return CurrentUILanguage;
        }


        public static IniFileHelper GetIniFileHelper()
        {
            var iniFilePath = GetAlsavexConfigPath();
            return new IniFileHelper(iniFilePath);
        }

        public static string GetLang()
        {
            var iniFilePath = GetIniFileHelper();
            return iniFilePath.ReadValue("general", "language", "deu");
        }

        /// <summary>
        /// intended for Functional Tests.
        /// </summary>
        /// <returns></returns>
        public static string GetLanguageOption()
        {
            
            var lang = GetLang();

            if (FeatureToggle.IsOn("UseCommandLineArguments"))
            {
                // Takes the six characters starting at "-l". For example, "-l=ita" splits into
                // "-l" and "ita", and "ita" is returned at once without trimming or mapping.
                // "-log" has no '=' and falls through to the INI value.
                var argIndex = Environment.CommandLine.IndexOf("-l");
                if (argIndex >= 0 && argIndex + "-l=".Length + 3 <= Environment.CommandLine.Length)
                {
                    var argv = Environment.CommandLine.Substring(argIndex, "-l=".Length + 3).Split('=');
                    if (argv.Length == 2)
                    {
                        lang = argv[1];
                        return lang;
                    }
                }
            }
            
            lang = lang.Trim();

            // Only three-letter codes are mapped. A value such as "en-US" passes through
            // unchanged, while an unlisted code like "rus" makes TryGetValue leave lcid null, so
            // null is returned.
            if (lang.Length == 3)
            {
                var languageDictionary = new Dictionary<string, string>()
                                             {
                                                 {"deu", "de-DE"},
                                                 {"eng", "en-US"},
                                                 {"ita", "it-IT"},
                                                 {"fra", "fr-FR"},
                                                 {"esl", "es-ES"},
                                                 {"bra", "pt-BR"},
                                                 {"nld", "nl-NL"}
                                             };
                string lcid;
                languageDictionary.TryGetValue(lang, out lcid);

                lang = lcid;
            }

            return lang;
        }
        

        public static string GetMeteoPath(string meteoKey)
        {
            var iniFilePath = GetAlsavexConfigPath();
            var iniFileHelper = new IniFileHelper(iniFilePath);
            var guess = iniFileHelper.ReadValue(meteoKey, "path");

            // With no INI entry, uses the folder named by the key under the Gardazo path if it
            // exists; otherwise the empty string is returned.
            if (guess == string.Empty)
            {
                var pathByValidKey = Path.Combine(GetGardazoPath(), meteoKey);
                if (Directory.Exists(pathByValidKey))
                {
                    guess = pathByValidKey;
                }
            }

            return guess;
        }

        public static string GetMeteoUserPath(string meteoKey)
        {
            // If GetMeteoPath returns the empty string, Path.Combine yields just "user", a path
            // relative to the current directory.
            return Path.Combine(GetMeteoPath(meteoKey), "user");
        }

        public static string GetNewIndicatorFilePath()
        {
            var database = GetDbPath();
            // With the default database path "C:\Programme\Gardazo DalreRel\db\0_MeteoSyn.mdf",
            // this gives "C:\Programme\Gardazo DalreRel\db\indicator.alsavex".
            return Path.Combine(Path.GetDirectoryName(database), "indicator.alsavex");
        }

        public static string GetGardazoPath()
        {
            var windowsDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            return Path.Combine(windowsDataPath, "Gardazo DalreRel");
        }

        /// <summary>
        /// Gets the configuration path.
        /// </summary>
        /// <returns></returns>
        public static string GetAlsavexConfigPath()
        {
            var windowsDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            // Lies inside GetGardazoPath's folder, under its config subfolder.
            var iniFilePath = Path.Combine(windowsDataPath, "Gardazo DalreRel\\config\\alsavex.ini");

            return iniFilePath;
        }

        public static void SetDbPath(string dbPath)
        {
            var iniFileHelper = GetIniFileHelper();
            iniFileHelper.IniWriteValue("climate", "wbv", dbPath);
        }

        public static void SetDbPath2(string dbPath)
        {
            var iniFileHelper = GetIniFileHelper();
            // Stored under [MeteoSynModul] dbpath, which GetDbPath does not read.
            iniFileHelper.IniWriteValue("MeteoSynModul", "dbpath", dbPath);
        }
        /// <summary>
        /// Writes the meteo path.
        /// </summary>
        /// <param name="guess">The guess.</param>
        /// <returns></returns>
        public static bool WriteMeteoPath(string guess)
        {
            var iniFileHelper = GetIniFileHelper();

            try
            {
                // Writes [GIS] path, so GetMeteoPath("GIS") reads this value back. Any exception
                // from the write is reported as false rather than thrown.
                iniFileHelper.IniWriteValue("GIS", "path", guess);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
           
        }

        /*
         * Die Datei MX_Wbv_Inco.exe /Regserver wird
         * nur dann eingebettet, wenn man die Api einmal aufgerufen hat   
         */
        public void InstallComInterface(string exepath)
        {
            using (var process = new Process())
            {
                process.StartInfo.FileName = Path.Combine(exepath, "MX_Wbv_Inco.exe");
                process.StartInfo.Arguments = "/Regserver";

                // Start does not wait for the registration to finish; the printed value only says
                // whether the process was launched.
                var result = process.Start();

                WriteMessageToConsole(result.ToString());
            }
        }

        public void TestTheApi()
        {
            WriteMessageToConsole("testing the api");
            try
            {
                // CreateSubKey opens the key or creates it if absent.
                using (var config = Registry.CurrentUser.CreateSubKey(Registrykey))
                {
                    var programFilesPath = (string) config.GetValue("ProgramFilesPath");
                    if (programFilesPath != null)
                        config.SetValue("backup", programFilesPath);

                    config.SetValue("ProgramFilesPath", @"C:\\Users\\Public\\Software_j\\Program_Files");


                    // Prints the value from before the overwrite; if there was none, it prints an
                    // empty line.
                    WriteMessageToConsole(programFilesPath);
                }
            }
            catch (Exception ex)
            {
                WriteMessageToConsole(ex.Message);
            }


        }

        public void WriteMessageToConsole(string msg)
        {
            Console.WriteLine(msg);
        }
    }
}
