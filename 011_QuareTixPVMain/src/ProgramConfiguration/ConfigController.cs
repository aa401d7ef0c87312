/*
 * Builds the program's runtime configuration from the executable folder, the user's documents
 * folder, the common application data folder, a per-session temp folder and the application
 * subfolder named by the Application setting. Results go into shared static objects (ConfigInfo,
 * ProgramInfo, GuiConfig, ColorsPV) rather than into this class. SetProgramValues fills
 * ProgramInfo from built-in settings or from a mapped config file and loads colours;
 * SetConfigValues then derives every path from ProgramInfo values such as ProductName and IniName,
 * so it depends on that call. CheckAllDocumentsExists creates user folders, copies missing
 * defaults and reports missing system files. Most file lookups try the application subfolder first
 * and fall back to the shared config or image folder.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.PV.Main.DB;
using System.Reflection;
using QuareTix.PV.Main.Properties;
using System.Xml.Linq;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Serialization;

namespace QuareTix.PV.Main.ProgramConfiguration
{
    /// <summary>
    /// Keeps only a few folder paths of its own; everything it computes is written to shared
    /// objects, so separate instances read and overwrite the same global configuration.
    /// </summary>
    public class ConfigController
    {
        #region Fields...

        /// <summary>
        /// Assigned only in InitProgramByIni; GetSetting and the optional-key checks read it, so
        /// they are valid only after that assignment.
        /// </summary>
        private ClientSettingsSection _appConfig;
        /// <summary>
        /// Set by SetConfigValues and read by InFswOrInAll and FileCopyXmlNoCopyMeldung, which
        /// therefore need SetConfigValues to have run first.
        /// </summary>
        private string _imageDir;
        private string _imageProjectScreenDir;
        /// <summary>
        /// Root for per-session temp folders, set by AdaptTempPathes; it stays null until then,
        /// which ResetDefaultTempDir and SetConfigValues check for.
        /// </summary>
        private string _tempDir;
        #endregion

        #region Properties...

        /// <summary>
        /// Location of the assembly that contains this class; every folder below is derived from
        /// its directory.
        /// </summary>
        private static string ExeLocationPath => Assembly.GetAssembly(typeof(ConfigController)).Location;

        /// <summary>
        /// Shared config folder next to the executable, e.g. C:\App\config.
        /// </summary>
        private string AlsavexConfigPath => Path.Combine(new FileInfo(ExeLocationPath).DirectoryName, "config");
        private string DefaultProjectFileName => ProjectInfo.PH_DefaultProject;
        private string OffGridSettingsFileName => ProjectInfo.PH_OffGridSettings;
        /// <summary>
        /// Config folder inside the application subfolder, e.g. C:\App\&lt;Application&gt;\config;
        /// the Application setting is trimmed each time. Several lookups prefer files here over the
        /// shared config folder.
        /// </summary>
        private string FswConfigPath => Path.Combine(new FileInfo(ExeLocationPath).DirectoryName, Settings.Default.Application.Trim(), "config");
        /// <summary>
        /// Source folder of the example projects that FileCopyApp copies into the user's examples
        /// folder.
        /// </summary>
        private string StartupConfigPath => Path.Combine(new FileInfo(ExeLocationPath).DirectoryName, Settings.Default.Application.Trim(), "StartupConfig");
        private string DefaultValuesUserPathFileName => ProjectInfo.PH_UserStandardValues;

        /// <summary>
        /// General image folder; ImageProjectScreenDir is the application-specific one that
        /// InFswOrInAll tries first.
        /// </summary>
        private string ImageDir { get => _imageDir; set => _imageDir = value; }
        private string ImageProjectScreenDir { get => _imageProjectScreenDir; set => _imageProjectScreenDir = value; }

        /// <summary>
        /// Fixed folder name used under the temp root and under the common application data folder.
        /// </summary>
        private string CompanyName => "QuareTix";

        private string TempDir { get => _tempDir; set => _tempDir = value; }
        #endregion

        #region Public
        /// <summary>
        /// Sets only the temp root; for example, a system temp folder becomes
        /// &lt;temp&gt;\&lt;CompanyName&gt;\&lt;major and minor&gt;. ConfigInfo paths change only
        /// when ResetDefaultTempDir, SetConfigValues or SetTestValues later add a session folder
        /// under it.
        /// </summary>
        public void AdaptTempPathes(string atempDir)
        {
            TempDir = Path.Combine(atempDir, CompanyName, ProgramInfo.ProgrammMajorAndMinor);
        }

        /// <summary>
        /// Returns false without copying anything when a user folder cannot be created. Otherwise
        /// it copies missing defaults, then checks six shipped files and shows one message listing
        /// every missing path. Exceptions from the copy steps are not caught here and reach the
        /// caller.
        /// </summary>
        public bool CheckAllDocumentsExists()
        {
            // DoCreateDirIfNotExists has already shown its own message for the failing folder, so
            // none is added here.
            if (!CreateDirectories())
            {
                return false;
            }

            // Each copy step skips its target when it already exists, so repeated calls do not
            // overwrite files the user already has.
            FileCopyWalkThrough();
            FileCopyXmlNoCopyMeldung();
            FileCopyApp();
            fileCopyIniFile();

            // FileExsists returns the path plus a space for a missing file and an empty string
            // otherwise, so the builder becomes a space-separated list of missing paths that stays
            // empty when all six exist.
            var nonExsistingFiles = new StringBuilder();
            nonExsistingFiles.Append(FileExsists(ConfigInfo.ImageTitelbildPath));
            nonExsistingFiles.Append(FileExsists(ConfigInfo.ConfigZip));
            nonExsistingFiles.Append(FileExsists(ConfigInfo.LizenzPath));
            nonExsistingFiles.Append(FileExsists(ConfigInfo.ReportPath));
            nonExsistingFiles.Append(FileExsists(ConfigInfo.ColorsPath));
            nonExsistingFiles.Append(FileExsists(ConfigInfo.UnitConverterData));

            if (!nonExsistingFiles.ToString().IsEmpty())
            {
                System.Windows.Forms.MessageBox.Show(string.Format("{0}{1}{2}",
                    Properties.Resources.RS_DieFolgendenSystemdateienFehlen,
                    nonExsistingFiles,
                    Properties.Resources.RS_InstallierenSieIhrProgrammErneut));
            }

            // A non-empty list means the message above was shown and the caller gets false.
            return nonExsistingFiles.Length == 0;
        }

        /// <summary>
        /// Deletes every sibling session folder created before today, plus any *.radius-error files
        /// in the parent folder. Failures to delete a folder or file, e.g. one still in use, are
        /// ignored and the loop continues with the next entry.
        /// </summary>
        private void CleanUpTempFiles()
        {
            // Strips the session GUID out of the session temp path to get its parent, so sibling
            // folders from earlier sessions can be enumerated. Example:
            // "...\Temp\QuareTix\6.0\<guid>" becomes "...\Temp\QuareTix\6.0\".
            var commonAppDataDir = ConfigInfo.TempDir.Replace(ConfigInfo.SessionId.ToString(), string.Empty);

            var tempDirs = new DirectoryInfo(commonAppDataDir);
            var directoryInfos = tempDirs.EnumerateDirectories().ToArray();

            foreach (var directoryInfo in directoryInfos)
            {
                // Only calendar dates are compared: a folder created late yesterday gives 1 and is
                // deleted, one created today gives 0 and is kept, so sessions started today
                // survive.
                var days = (DateTime.Now.Date - directoryInfo.CreationTime.Date).Days;
                if (days < 1)
                {
                    continue;
                }

                try
                {
                    Directory.Delete(directoryInfo.FullName, true);
                }
                catch
                {
                    // nu
                }
            }

            // Only the parent folder itself is searched, not its subfolders.
            var filesInTempFolder = tempDirs.GetFiles("*.radius-error");
            foreach(var file in filesInTempFolder)
            {
                try
                {
                    File.Delete(file.FullName);
                }
                catch (Exception)
                {
                    // nu
                }

            }
        }

        /// <summary>
        /// Deletes the session temp folder, then the default temp folder, then older sibling
        /// sessions. All three steps share one try block, so an exception in any step ends the
        /// method and skips the steps after it.
        /// </summary>
        public void CleanUp()
        {
            try
            {
                Directory.Delete(ConfigInfo.TempDir, true);
                Directory.Delete(ConfigInfo.DefaultTempDir, true);
                CleanUpTempFiles();

            }
            catch (Exception)
            {
                // nu
            }
        }

        /// <summary>
        /// The session temp folder is created directly and may throw. The user folders go through
        /// DoCreateDirIfNotExists, and the &amp;&amp; chain stops at the first failure, so at most
        /// one error message appears and later folders are not attempted.
        /// </summary>
        public bool CreateDirectories()
        {
            Directory.CreateDirectory(ConfigInfo.TempDir);

            var allDirectoriesAvailable = DoCreateDirIfNotExists(ConfigInfo.UserDir);
            allDirectoriesAvailable = allDirectoriesAvailable && DoCreateDirIfNotExists(ConfigInfo.UserProjectsDir);
            allDirectoriesAvailable = allDirectoriesAvailable && DoCreateDirIfNotExists(ConfigInfo.ConsumptionUserDir);
            allDirectoriesAvailable = allDirectoriesAvailable && DoCreateDirIfNotExists(ConfigInfo.AdditionalUserDir);
            allDirectoriesAvailable = allDirectoriesAvailable && DoCreateDirIfNotExists(ConfigInfo.PhotoplanDir);
            // PhotoplanDir points into the session temp folder set by InitTempPathes, so this step
            // also needs SetConfigValues to have run.
            allDirectoriesAvailable = allDirectoriesAvailable && DoCreateDirIfNotExists(ConfigInfo.PhotoplanHelpDir);

            return allDirectoriesAvailable;
        }

        /// <summary>
        /// With the file deleted first, FileCopyIni finds nothing to keep and always copies the
        /// selected template to the user path.
        /// </summary>
        public void ForceCopyDefaultFile()
        {
            File.Delete(ConfigInfo.DefaultValuesUserPath);
            FileCopyIni();
        }

        /// <summary>
        /// Returns ini only when it is non-empty and names an existing folder; for example, a
        /// folder stored in the ini file that has since been deleted falls back to dir.
        /// </summary>
        public string IniOrDefaultDir(string ini, string dir)
        {
            var isNotEmpty = !ini.IsEmpty();
            if (isNotEmpty)
            {
                isNotEmpty = Directory.Exists(ini);
            }
            return isNotEmpty ? ini : dir;
        }

        /// <summary>
        /// Replaces the default temp folder with a fresh, empty one and repoints the default
        /// project and off-grid file paths at it. If the TempFolder setting names an existing
        /// folder, that folder is used instead of a new GUID folder, so on the next call it is
        /// deleted with all contents and recreated.
        /// </summary>
        public void ResetDefaultTempDir()
        {           
            // The previous folder is removed first, together with everything in it.
            if (Directory.Exists(ConfigInfo.DefaultTempDir))
            {
                Directory.Delete(ConfigInfo.DefaultTempDir, true);
            }

            // Lets this method work before SetConfigValues has set the temp root, using the system
            // temp folder.
            if (TempDir == null)
            {
                AdaptTempPathes(Path.GetTempPath());
            }                
            
            var dir = Path.Combine(TempDir, Guid.NewGuid().ToString());
            ConfigInfo.DefaultTempDir = DirOrDefaultDir(Settings.Default.TempFolder.Trim(), dir);
            // The default file paths are recomputed because DefaultTempDir has just changed.
            ConfigInfo.DefaultProjectPath = Path.Combine(ConfigInfo.DefaultTempDir, DefaultProjectFileName);
            ConfigInfo.OffGridDefaultPath = Path.Combine(ConfigInfo.DefaultTempDir, OffGridSettingsFileName);
            Directory.CreateDirectory(ConfigInfo.DefaultTempDir);
        }

        /// <summary>
        /// Computes every path in ConfigInfo from the executable folder, the user's documents
        /// folder, the common application data folder and a new session GUID, creating the shared
        /// data folder and refreshing the user databases on the way. It reads ProgramInfo values
        /// set by SetProgramValues. Each call starts a new session ID and a new temp folder.
        /// </summary>
        public void SetConfigValues()
        {
            if (TempDir == null)
            {
                AdaptTempPathes(Path.GetTempPath());
            }
            // Personal is the current user's documents folder; CommonApplicationData is the
            // machine-wide data folder shared by all users.
            var myDocumentsDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            var allUsersDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            var startupDir = new FileInfo(ExeLocationPath).DirectoryName;

            // value of IniObj.RegionalTemplate may be invalid at this time, 
            // because the ini file may not be parsed yet.
            const string regionalTemplateDefault = nameof(RegionalTemplate.General);

            // One GUID per call names this session's temp folder; CleanUpTempFiles later strips it
            // from ConfigInfo.TempDir to reach the parent folder.
            var sessionId = Guid.NewGuid();
            ConfigInfo.DownloadLink = "http://updates.example/online/update/info.xml";
            var autoDocumentDir = Path.Combine(allUsersDir, CompanyName);
            var commonDocumentsDir = Path.Combine(autoDocumentDir, ProjectInfo.ProjectInstData, ProgramInfo.ProductName);
            var instanceTemp = Path.Combine(TempDir, sessionId.ToString());
            // The TempFolder setting wins only if that folder already exists; otherwise the
            // session folder <temp root>\<guid> is used.
            var defaultTemp = DirOrDefaultDir(Settings.Default.TempFolder.Trim(), instanceTemp);
            // User folder per major and minor version, so each version keeps its own ini file,
            // projects and default values.
            var contentDocumentsDir = Path.Combine(myDocumentsDir, ProgramInfo.CompanyName,
                ProgramInfo.ProgrammMajorAndMinor);

            var helpDir = Path.Combine(startupDir, "help");
            var xsdDir = Path.Combine(startupDir, Settings.Default.Application.Trim(), "xsd");

            ImageDir = Path.Combine(startupDir, "images");
            ImageProjectScreenDir = Path.Combine(startupDir, Settings.Default.Application.Trim(), "images");

            var iniFileName = ProgramInfo.IniName + ".ini";

            ConfigInfo.IniPath = Path.Combine(contentDocumentsDir, iniFileName);
            // Uses the ini template in the application subfolder when that file exists, otherwise
            // the one in the shared config folder.
            ConfigInfo.IniDefaultPath = DirOrDefaultValue(Path.Combine(FswConfigPath, iniFileName),
                Path.Combine(AlsavexConfigPath, iniFileName));
            
            var userRegionString = IniObj.Instance.ProjectNew.RegionalTemplate.ToString();

            // Regional defaults file in the application subfolder if it exists, else the General
            // one there; the fallback path is returned without checking that it exists. The
            // shared-config pair below works the same way.
            var userRegionDir = DirOrDefaultValue(
                Path.Combine(FswConfigPath, userRegionString, DefaultValuesUserPathFileName),
                Path.Combine(FswConfigPath, regionalTemplateDefault, DefaultValuesUserPathFileName));
            var dafaultRegionDir = DirOrDefaultValue(
                Path.Combine(AlsavexConfigPath, userRegionString, DefaultValuesUserPathFileName),
                Path.Combine(AlsavexConfigPath, regionalTemplateDefault, DefaultValuesUserPathFileName));

            ConfigInfo.SessionId = sessionId;
            ConfigInfo.MyDocumentsDir = myDocumentsDir;
            ConfigInfo.DbFile = "PVSol50.pvsdat";
            // Shipped database that UserDatabase copies over the user's copy when that copy is
            // missing or outdated.
            ConfigInfo.DbConfigPath = Path.Combine(AlsavexConfigPath, "PVSol50.pvsdat");
            ConfigInfo.DbConsumptionConfigPath = Path.Combine(AlsavexConfigPath, ProjectInfo.PH_ConsumptionDat);

            // The shared data folder is made here, before the databases are copied into it.
            Directory.CreateDirectory(commonDocumentsDir);
            // Both folder arguments are the same, so UserDatabase skips its separate candidate
            // check and goes straight to the checks on the single file.
            ConfigInfo.DbUserPath = UserDatabase(commonDocumentsDir, commonDocumentsDir, ProjectInfo.PH_Userpvsdat);
            ConfigInfo.DbUserPathConsumption = UserDatabaseConsumption(commonDocumentsDir, ProjectInfo.PH_UserConsumptionDat);

            // Only the path under the 3.1 folder is stored here; nothing is read or copied.
            ConfigInfo.DbUserPath31 =
                Path.Combine(autoDocumentDir, ProjectInfo.ProjectInstData, "3.1", ProjectInfo.PH_Userpvsdat);

            ConfigInfo.DbUserDir = commonDocumentsDir;
            ConfigInfo.DbConsumptionDir = Path.Combine(commonDocumentsDir, ProjectInfo.PH_DB_Consumption);
            // Set so that ResetDefaultTempDir deletes this folder if it exists; it then replaces
            // DefaultTempDir with a GUID folder under TempDir or with the TempFolder setting.
            ConfigInfo.DefaultTempDir = Path.Combine(defaultTemp, ProjectInfo.PH_Temp);
            ResetDefaultTempDir();
            ConfigInfo.DefaultProjectPath = Path.Combine(ConfigInfo.DefaultTempDir, DefaultProjectFileName);
            ConfigInfo.OffGridDefaultPath = Path.Combine(ConfigInfo.DefaultTempDir, OffGridSettingsFileName);
            ConfigInfo.DbDefaultsPath = Path.Combine(startupDir, ProjectInfo.PH_PVSol50dbdat);

            ConfigInfo.ConfigZip = Path.Combine(startupDir,
                 Settings.Default.Application.Trim(), $"{ProgramInfo.ProductName}.exe.cfgzipped");

            ConfigInfo.FeaturesXml = "PVSOLlite_Features.xml";

            ConfigInfo.ConstraintsPath = "";

            ConfigInfo.UserDir = contentDocumentsDir;
            ConfigInfo.InterUpdateUrl = "http://updates.example/online/update/";

            // Argument 0 is the executable path and is skipped; only an argument that starts with
            // the switch counts, so a path or file name containing "-u" does not.
            var commandLineArgs = Environment.GetCommandLineArgs();
            var updateArg = commandLineArgs.Skip(1).FirstOrDefault(a => a.ToLower().StartsWith("-u"));
            // The switch is matched case-insensitively. In "-uURL" form the URL follows the switch
            // directly and TestMode becomes false; in "-u URL" form the URL is the next argument
            // and TestMode becomes true. TestMode is left untouched when no switch is given.
            if (commandLineArgs.Length > 0 && updateArg != null)
            {
                // IndexOf is exact and case-sensitive, so a bare "-U", or "-u" as the last
                // argument, changes nothing.
                var updateArgIndex = commandLineArgs.ToList().IndexOf("-u");
                if (updateArg.Length > 2)
                {
                    ConfigInfo.InterUpdateUrl = updateArg.Substring(2).Trim();
                    ConfigInfo.TestMode = false;
                }
                else if (updateArgIndex >= 0 && commandLineArgs.Length > updateArgIndex + 1)
                {
                    ConfigInfo.InterUpdateUrl = commandLineArgs[updateArgIndex + 1];
                    ConfigInfo.TestMode = true;
                }
            }

            ConfigInfo.StartUpDir = startupDir;
            ConfigInfo.MeteoDir = Path.Combine(autoDocumentDir, "meteo");
            ConfigInfo.MeteoDefaultPath = Path.Combine(startupDir, "meteo", ProgramInfo.MeteoData);
            ConfigInfo.EconomyNaZipPath = Path.Combine(defaultTemp, "economy.naz");
            ConfigInfo.NecTable = Path.Combine(AlsavexConfigPath, "NEC690_4.xml");
            ConfigInfo.DocumentsDir = helpDir;
            ConfigInfo.DocumentsFswDir = xsdDir;
            ConfigInfo.ConsumptionUserDir = Path.Combine(contentDocumentsDir, "Consumption");           
            ConfigInfo.AdditionalUserDir = Path.Combine(contentDocumentsDir, "MyOwnData");            
            // Target file of FileCopyIni and ForceCopyDefaultFile.
            ConfigInfo.DefaultValuesUserPath = Path.Combine(contentDocumentsDir, DefaultValuesUserPathFileName);
            ConfigInfo.ConfigDir = AlsavexConfigPath;
            ConfigInfo.ConfigFswDir = FswConfigPath;
            ConfigInfo.AdressFormatePath = Path.Combine(AlsavexConfigPath, "PVSOlMountingCostAdressFormat.xsd");
            ConfigInfo.UnitConverterData = Path.Combine(AlsavexConfigPath, "unitconverter.data");

            // The ini's Projekte folder is used when it exists, otherwise the Standardvorlagen
            // folder in the versioned user documents folder.
            ConfigInfo.UserProjectsDir = IniOrDefaultDir(
                IniObj.Instance.Projekte,
                Path.Combine(contentDocumentsDir, "Standardvorlagen"));

            // Derived from UserProjectsDir, so it must be set after it; FileCopyApp copies the
            // example projects here.
            ConfigInfo.UserExamplesProjectsDir = Path.Combine(ConfigInfo.UserProjectsDir, "Beispiele");
            ConfigInfo.ReportPath = Path.Combine(helpDir, ProjectInfo.PH_Reports);
            ConfigInfo.PhotoplanHelpDir = Path.Combine(autoDocumentDir, "help");

            ConfigInfo.VerbraucherDefinitionXsdPath = Path.Combine(AlsavexConfigPath, "CMLastprofile.xsd");
            ConfigInfo.ImageTitelbildPath = Path.Combine(ImageDir, "Titelbild.bmp");

            ConfigInfo.ImageWelcomePagePath = Path.Combine(ImageProjectScreenDir, "Welcome_Page.jpg");
            ConfigInfo.ImageLeftWelcomePagePath = Path.Combine(ImageProjectScreenDir, "left_Welcome_Page.jpg");
            // Each image is looked up in the application image folder first and the general image
            // folder second, so an application can replace single images.
            ConfigInfo.ImageSplashPath = InFswOrInAll("Fenster_Splash.png");
            ConfigInfo.ImageBatterieConfigPath = InFswOrInAll("Batterie_Konfig.png");
            ConfigInfo.ImageBatterieInvConfigPath = InFswOrInAll("Batterie_Konfig_Invert.png");
            ConfigInfo.ImageModulVerschaltungPath = InFswOrInAll("Fenster_DachModulFlaechen_Verschaltung.png");
            ConfigInfo.ImageEconomyPath = InFswOrInAll("Wirtschaftlichkeit.png");
            ConfigInfo.ImageCablePath = InFswOrInAll("Fenster_Stringboxen_Kabel.png");
            ConfigInfo.ImagePlanPath = InFswOrInAll("Projektplanung_Aufstellungsplanung.png");
            ConfigInfo.ImageResultsPath = InFswOrInAll("Ergebnisse.png");
            ConfigInfo.ImageSimulationPath = InFswOrInAll("Simulation.png");
            ConfigInfo.ImageProjectdataPath = InFswOrInAll("Projekt.png");
            ConfigInfo.ImageCompanyPath = InFswOrInAll("Firma.png");
            ConfigInfo.ImageModulPath = InFswOrInAll("Modul.png");
            ConfigInfo.Image3DVisuPath = InFswOrInAll("3DVisualisierung.png");
            ConfigInfo.ImageZusatzgeneratorPath = InFswOrInAll("Zusatzgenerator.png");
            ConfigInfo.ImageBatterieWrPath = InFswOrInAll("Regler_Wrlader.png");
            ConfigInfo.ImageBatterieSystem = InFswOrInAll("Batteriesystem.png");
            ConfigInfo.ImageVerbrauchPath = InFswOrInAll("Verbrauch.png");
            ConfigInfo.ImageProjectSelection = InFswOrInAll("Projektauswahl.png");
            ConfigInfo.ImagePfeilZuPath = InFswOrInAll("directional_arrow_close.png");
            ConfigInfo.ImagePfeilAufPath = InFswOrInAll("directional_arrow_open.png");
            ConfigInfo.ImageFehlerPath = InFswOrInAll("Fehler_32.png");
            ConfigInfo.ImageKeineSimulationPath = InFswOrInAll("16x16_Feder.png");
            ConfigInfo.ImageWarnungPath = InFswOrInAll("Warnung_32.png");
            ConfigInfo.ImageInfoPath = InFswOrInAll("Info_32.png");
            ConfigInfo.ImageHeaderPath = InFswOrInAll("Fenster_Kopfbereich.png");
            ConfigInfo.ImageWelcomePath = InFswOrInAll("hintergrund.jpg");
            ConfigInfo.ImageBackPath = InFswOrInAll("Zurueck.png");
            ConfigInfo.ImageNextPath = InFswOrInAll("Weiter.png");
            ConfigInfo.ImageCompanyTopPath = InFswOrInAll("firmenlogo_oben.png");
            ConfigInfo.ImageSMAAnlagePath = InFswOrInAll("smaAnlage.png");
            ConfigInfo.ImageSMAAnlageBackupPath = InFswOrInAll("smaAnlage_Backup.png");
            ConfigInfo.ImagePVVolleinspeisungPath = InFswOrInAll("pvVolleinspeisung.png");
            ConfigInfo.ImagePVUeberschussPath = InFswOrInAll("pvUeberschuss.png");
            ConfigInfo.ImagePVBatteriePath = InFswOrInAll("pvBatterie.png");
            // The folder itself is chosen the same way: the application image folder when it
            // exists, otherwise the general one.
            ConfigInfo.ImagesDir = DirOrDefaultDir(ImageProjectScreenDir, ImageDir);

            // Final defaults template: the application-subfolder candidate if that file exists,
            // otherwise the shared-config candidate.
            ConfigInfo.ProjectDefaultValuesPath = DirOrDefaultValue(userRegionDir, dafaultRegionDir);

            ConfigInfo.RoofGraficFileName = Path.Combine(defaultTemp, "roof.gif");

            // Points ConfigInfo.TempDir and all per-session temp file paths at defaultTemp;
            // CreateDirectories creates that folder later.
            InitTempPathes(defaultTemp);
        }

        /// <summary>
        /// Recomputes only ProjectDefaultValuesPath from the region currently in IniObj, for use
        /// once the ini is loaded or the region has changed. Order of preference: application
        /// subfolder regional, application subfolder General, shared config regional, shared config
        /// General; the last is returned even if missing.
        /// </summary>
        public void SetDefaultTemplatePath()
        {
            var userRegionString = IniObj.Instance.ProjectNew.RegionalTemplate.ToString();
            var defaultRegionString = nameof(RegionalTemplate.General);

            var fswTemplatePath = DirOrDefaultValue(
                Path.Combine(FswConfigPath, userRegionString, DefaultValuesUserPathFileName),
                Path.Combine(FswConfigPath, defaultRegionString, DefaultValuesUserPathFileName));
            var alsavexTemplatePath = DirOrDefaultValue(
                Path.Combine(AlsavexConfigPath, userRegionString, DefaultValuesUserPathFileName),
                Path.Combine(AlsavexConfigPath, defaultRegionString, DefaultValuesUserPathFileName));

            ConfigInfo.ProjectDefaultValuesPath = DirOrDefaultValue(fswTemplatePath, alsavexTemplatePath);
        }

        /// <summary>
        /// Sets up a fixed configuration for tests: default program values from settings, fixed
        /// database versions, an empty unit converter repository and the first unit system. The
        /// version parts are set to major "0" and minor "6", and the data folders get fixed
        /// absolute paths that do not depend on the executable location.
        /// </summary>
        public void SetTestValues()
        {
            InitProgramWithDefaultValues();
            SetTestDb();
            QuareTix.Common.UnitConversion.UnitConvert.Repository =
                new QuareTix.Common.UnitConversion.Internal.UnitConverterRepository("");

            // Selects the first registered unit system, so Systems needs at least one entry.
            Units.UnitSystems.CurrentSystemId = Units.UnitSystems.Systems[0].ID;

            ProgramInfo.Minor = "6";
            ProgramInfo.Major = "0";
            // Sets the temp root, then points ConfigInfo.TempDir and its derived paths straight at
            // it, without a session GUID, and creates that folder.
            AdaptTempPathes(@"c:\temp");
            InitTempPathes(TempDir);
            Directory.CreateDirectory(ConfigInfo.TempDir);

            ConfigInfo.MeteoDefaultPath = @"G:\Source\ALSAVEX\Komponenten\Main.Panels\meteo\Ksnoaa59_83_13_24b_v1.4.m";
            ConfigInfo.VerbraucherDefinitionXsdPath = @"G:\Source\ALSAVEX\PVSOLPremium\bin\Debug_x86\xsd\CMLastprofile.xsd";
            ConfigInfo.ConfigDir = @"G:\Source\ALSAVEX\Komponenten\Main.Panels\bin\Debug_x86\config";
            ConfigInfo.UserProjectsDir = @"G:\Source\ALSAVEX\Komponenten\Main.Panels\bin\Debug_x86\StandardValues";
            ConfigInfo.DbUserDir = @"G:\Source\ALSAVEX\Komponenten\Main.Panels\bin\Debug_x86";
            ConfigInfo.StartUpDir = @"G:\Source\ALSAVEX\Komponenten\Main.Panels\bin\Debug_x86";
            ConfigInfo.ConfigFswDir = string.Empty;
            ConfigInfo.ConfigZip = Path.Combine(ConfigInfo.StartUpDir,
                Settings.Default.Application.Trim(), @"PVSOLPremium.exe.cfgzipped");
        }

        /// <summary>
        /// Order matters: SetPaths comes first because the colour loading reads the paths it sets
        /// and InitProgramByIni opens ConfigInfo.AppConfigPath. An empty Application setting
        /// selects the built-in settings; otherwise values come from appConfig.exe.config in that
        /// application subfolder.
        /// </summary>
        public void SetProgramValues()
        {
            SetPaths();
            SetMandatoryProgramValues();
            SetTestDb();

            if (Settings.Default.Application.Trim().IsEmpty())
            {
                InitProgramWithDefaultValues();
            }
            else
            {
                InitProgramByIni();
            }

            GuiConfig.Instance.ApplicationIcon = ProgramInfo.ApplicationIcon;
            // Version of the executing assembly in its dotted string form, e.g. "6.0.1234.0".
            ProgramInfo.ProgrammVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
        }

        /// <summary>
        /// Sets the database and file format versions that UserDatabase and UserDatabaseConsumption
        /// compare against. It is called from both SetProgramValues and SetTestValues, so these
        /// values apply in every run.
        /// </summary>
        private static void SetTestDb()
        {
            ProgramInfo.DbVersion = 3.5;
            ProgramInfo.DbVersionConsumption = 1.0;
            ProgramInfo.FileVersion = 4.0;

        }

        /// <summary>
        /// Opens the help file at ConfigInfo.HelpPath at the topic with this id; a new Control
        /// serves only as the parent argument.
        /// </summary>
        public void ShowHelp(string id)
        {
            var control = new Control();
            Help.ShowHelp(control, ConfigInfo.HelpPath, HelpNavigator.TopicId, id);
        }

        /// <summary>
        /// Returns the path of the user database to use. A file that cannot be read, written or
        /// backed up is returned as it is; an outdated one is backed up and replaced with a fresh
        /// copy of the shipped database.
        /// </summary>
        public string UserDatabase(string aDbIniFolder, string aAllUsersDbDir, string aDbFile)
        {
            // A candidate in a preferred folder, used only when it differs from res, exists and
            // has an allowed version.
            var checkFile = Path.Combine(aDbIniFolder, aDbFile);

            // look up last edited file in documents of the user      
            var res = Path.Combine(aAllUsersDbDir, aDbFile);

            var versionChecker = new DbVersionChecker { Version = ProgramInfo.DbVersion };

            if (checkFile != res)
            {
                if (File.Exists(checkFile))
                {
                    if (versionChecker.DbHasAllowedVersion(checkFile))
                    {
                        return checkFile;
                    }
                }
            }
            // The checks on the shared-folder file run in this order: unreadable, returned
            // unchanged; allowed version, returned; not writable, returned; otherwise warn, back
            // up and replace.
            if (File.Exists(res))
            {
                if (!HasFileReadOrWritePermission(res, FileAccess.Read))
                {
                    return res;
                }
                if (versionChecker.DbHasAllowedVersion(res))
                {
                    return res;
                }
                if (!HasFileReadOrWritePermission(res, FileAccess.Write))
                {
                    return res;
                }
                // Splitting removes the {0} markers and the first two pieces are joined with a
                // line break before formatting. The resource text must contain at least one {0}
                // marker, since obsolete[1] is read.
                var obsolete = Resources.RS_DatenbankKorrupt.Split(
                    new [] {@"{0}"}, 
                    StringSplitOptions.None);
                var msg = obsolete[0] + Environment.NewLine + obsolete[1];
                
                MessageBox.Show(string.Format(msg, res, res + @".backup"),
                    Resources.RS_Fehler);
                try
                {
                    // The backup suffix comes from PH_BackupDatabase, while the message text uses
                    // ".backup".
                    File.Copy(res, res + ProjectInfo.PH_BackupDatabase, true);
                }
                catch (Exception)
                {
                    // Without a backup the outdated file is not overwritten but returned as it is.
                    return res;
                }
            }

            try
            {
                // Reached when no file exists or after a successful backup. It overwrites res with
                // the shipped database and ignores copy failures, so the returned path may not
                // exist.
                File.Copy(ConfigInfo.DbConfigPath, res, true);
            }
            catch (Exception)
            {
                //nix
            }

            return res;
        }

        /// <summary>
        /// Applies the same checks as UserDatabase to the consumption database, compared against
        /// DbVersionConsumption, with no preferred-folder candidate.
        /// </summary>
        public string UserDatabaseConsumption(string aAllUsersDbDir, string aDbFile)
        {
            // look up last edited file in documents of the user
            var res = Path.Combine(aAllUsersDbDir, aDbFile);

            var versionChecker = new DbVersionChecker { Version = ProgramInfo.DbVersionConsumption };

            if (File.Exists(res))
            {
                if (!HasFileReadOrWritePermission(res, FileAccess.Read))
                {
                    return res;
                }
                if (versionChecker.DbHasAllowedVersion(res))
                {
                    return res;
                }
                if (!HasFileReadOrWritePermission(res, FileAccess.Write))
                {
                    return res;
                }
                var obsolete = Resources.RS_DatenbankKorrupt.Split(
                    new[] { @"{0}" }, 
                    StringSplitOptions.None);

                var msg = obsolete[0] + Environment.NewLine + obsolete[1];

                MessageBox.Show(string.Format(msg, res, res + @".backup"),
                    Resources.RS_Fehler);
                // The backup uses the fixed ".backup" suffix and is not inside a try, so a failed
                // backup throws to the caller before the shipped file is copied.
                File.Copy(res, res + @".backup", true);
            }

            try
            {
                File.Copy(ConfigInfo.DbConsumptionConfigPath, res, true);
            }
            catch (Exception)
            {
                //nix
            }

            return res;

        }
        #endregion

        #region Private        
        /// <summary>
        /// Parses "R,G,B" text; for example, " 0,73,171 " gives Color.FromArgb(0, 73, 171), fully
        /// opaque. Each part must fit a byte, and fewer than three parts or bad numbers throw,
        /// which the colour loaders catch and report as failure.
        /// </summary>
        private Color GetColor(string colorString)
        {
            var rgb = colorString.Trim().Split(',');
            return Color.FromArgb(byte.Parse(rgb[0]), byte.Parse(rgb[1]), byte.Parse(rgb[2]));
        }

        /// <summary>
        /// Keeps an existing user defaults file only if LoadFile.TestFileVersion accepts it;
        /// otherwise it copies the selected template over it.
        /// </summary>
        private void FileCopyIni()
        {
            // if file exists, terminate
            if (File.Exists(ConfigInfo.DefaultValuesUserPath))
            {
                if (LoadFile.TestFileVersion(ConfigInfo.DefaultValuesUserPath))
                {
                    return;
                }
            }
            // Throws when ProjectDefaultValuesPath is missing, because the last fallback of the
            // template lookup is not checked for existence.
            File.Copy(ConfigInfo.ProjectDefaultValuesPath, ConfigInfo.DefaultValuesUserPath,
                true);
        }

        /// <summary>
        /// Copies the ini template only when the user has no ini yet, then reloads IniObj from it.
        /// The language tag is saved before the reload and restored after, so a language chosen
        /// earlier in this run survives.
        /// </summary>
        private void fileCopyIniFile()
        {
            if (!File.Exists(ConfigInfo.IniPath))
            {
                var lang = IniObj.Instance.LanguageTag;
                File.Copy(ConfigInfo.IniDefaultPath, ConfigInfo.IniPath, true);
                IniObj.Instance.Load();
                IniObj.Instance.LanguageTag = lang;
            }

        }

        /// <summary>
        /// Copies each example project once: files already in the user's examples folder are left
        /// alone, so user changes to them survive.
        /// </summary>
        private void FileCopyApp()
        {
            var examplesDir = DirOrDefaultDir(string.Empty, StartupConfigPath);
            if (!Directory.Exists(examplesDir))
            {
                return;
            }
            var fileNames = Directory.GetFiles(examplesDir);

            if (!Directory.Exists(ConfigInfo.UserExamplesProjectsDir))
            {
                Directory.CreateDirectory(ConfigInfo.UserExamplesProjectsDir);
            }

            foreach (var from in fileNames)
            {
                var toCheck = Path.Combine(ConfigInfo.UserExamplesProjectsDir, Path.GetFileName(from));
                if (File.Exists(toCheck))
                {
                    continue;
                }

                File.Copy(from, toCheck, true);
            }
        }

        /// <summary>
        /// Copies the help video only when the target is missing; File.Copy throws if the source
        /// video is missing.
        /// </summary>
        private void FileCopyWalkThrough()
        {
            if (File.Exists(ConfigInfo.PhotoplanHelpVideoPath))
            {
                return;
            }
            File.Copy(ConfigInfo.PhotoPlanVideoPath, ConfigInfo.PhotoplanHelpVideoPath, true);
        }

        /// <summary>
        /// Copies the files of the books image folder into a books folder under the user's
        /// documents, only when that folder does not exist yet. Any error is ignored, and a partial
        /// copy is not repeated later because the folder then exists.
        /// </summary>
        private void FileCopyXmlNoCopyMeldung()
        {
            var commonApplicationDir = Path.Combine(ConfigInfo.MyDocumentsDir, @"QuareTix\books");

            try
            {
                if (!Directory.Exists(commonApplicationDir))
                {
                    Directory.CreateDirectory(commonApplicationDir);
                    var books = Path.Combine(ImageDir, "books");

                    var fileNames = Directory.GetFiles(books);
                    foreach (var from in fileNames)
                    {                        
                        File.Copy(from, Path.Combine(commonApplicationDir, Path.GetFileName(from)), true);
                    }                    
                }
            }                
            catch (Exception)
            {
                // nix
            }
        }

        /// <summary>
        /// Returns true when the folder exists or was created. On failure it shows the formatted
        /// message with the folder path and returns false instead of throwing.
        /// </summary>
        private bool DoCreateDirIfNotExists(string dir)
        {
            if (Directory.Exists(dir) == false)
            {
                try
                {
                    Directory.CreateDirectory(dir);
                }
                catch (Exception)
                {
                    MessageBox.Show(string.Format(Resources.RS_VerzeichnisKannNichtErstelltWerden, dir));
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Returns dir1 only when it is an existing folder; dir2 is returned without any check.
        /// </summary>
        private string DirOrDefaultDir(string dir1, string dir2)
        {
            return Directory.Exists(dir1) ? dir1 : dir2;
        }

        /// <summary>
        /// Works like DirOrDefaultDir but tests for a file: both arguments are file paths, and dir2
        /// is returned unchecked.
        /// </summary>
        private string DirOrDefaultValue(string dir1, string dir2)
        {
            return File.Exists(dir1) ? dir1 : dir2;
        }

        /// <summary>
        /// Returns "path " for a missing file, e.g. "C:\App\config\progColors.xml ", and an empty
        /// string for an existing one.
        /// </summary>
        private static string FileExsists(string path)
        {
            return !File.Exists(path) ? path + @" " : string.Empty;
        }

        /// <summary>
        /// Fills ProgramInfo from the compiled-in Settings.Default. No extension DLLs are used in
        /// this mode, so ExtensionPaths is empty, and the prototype GUIDs come from the database
        /// defaults.
        /// </summary>
        private void InitProgramWithDefaultValues()
        {
            ProgramInfo.DocumentsRootDir = Settings.Default.DocumentsRootDir;
            ProgramInfo.Minor = Settings.Default.Minor;
            ProgramInfo.Major = Settings.Default.Major;
            ProgramInfo.CompanyName = CompanyName;
            ProgramInfo.ReleaseName = Settings.Default.ReleaseName;
            ProgramInfo.ProductName = Settings.Default.ProductName;
            ProgramInfo.MeteoData = Settings.Default.MeteoData;
            ProgramInfo.CompanyInfo = new ProgramInfo.CompanyInformation
            {
                Address1 = Settings.Default.Address1,
                Address2 = Settings.Default.Address2,
                Address3 = Settings.Default.Address3,
                Internet = Settings.Default.Internet,
                Email = Settings.Default.Email,
                Company = Settings.Default.Company,
                Fax = Settings.Default.Fax,
                Phone = Settings.Default.Phone
            };

            ProgramInfo.CopyRightInSplashVisible = Settings.Default.CopyRightInSplashVisible;
            ProgramInfo.CompanyLogoVisible = Settings.Default.CompanyLogoVisible;
            ProgramInfo.SplashStartY = Settings.Default.SplashStartY;
            ProgramInfo.ProgrammId = Settings.Default.ProgrammID;
            ProgramInfo.ProgrammServerUpdateName = Settings.Default.ProgrammServerUpdateName;
            ProgramInfo.ExtensionPaths = new string[0];

            ProgramInfo.IniName = Settings.Default.IniName;

            SetDefaultGuids();
        }

        /// <summary>
        /// Reads the same values as InitProgramWithDefaultValues, but from the applicationSettings
        /// section of the mapped config file in the application subfolder. Required keys are read
        /// without checks; the five prototype GUIDs are optional and override the defaults only
        /// when present.
        /// </summary>
        private void InitProgramByIni()
        {
            var fileMap = new ExeConfigurationFileMap { ExeConfigFilename = ConfigInfo.AppConfigPath };
            var config = ConfigurationManager.OpenMappedExeConfiguration(fileMap, ConfigurationUserLevel.None);

            // The cast expects a section with exactly this name; the result is kept for GetSetting
            // and the optional-key checks below.
            _appConfig = (ClientSettingsSection)config.GetSection("applicationSettings/QuareTix.PV.Main.Properties.Settings");
            ProgramInfo.DocumentsRootDir = GetSetting("DocumentsRootDir");
            ProgramInfo.Minor = GetSetting("Minor");
            ProgramInfo.Major = GetSetting("Major");
            ProgramInfo.ReleaseName = GetSetting("ReleaseName");

            ProgramInfo.IniName = GetSetting("IniName");
            ProgramInfo.CompanyName = GetSetting("CompanyName");
            ProgramInfo.ProductName = GetSetting("ProductName");
            ProgramInfo.MeteoData = GetSetting("MeteoData");
            ProgramInfo.CompanyInfo = new ProgramInfo.CompanyInformation
            {
                Company = GetSetting("Company"),
                Address1 = GetSetting("Address1"),
                Address2 = GetSetting("Address2"),
                Address3 = GetSetting("Address3"),
                Internet = GetSetting("Internet"),
                Email = GetSetting("Email"),
                Fax = GetSetting("Fax"),
                Phone = GetSetting("Phone")
            };

            ProgramInfo.CopyRightInSplashVisible = GetSetting("CopyRightInSplashVisible").ToBool();
            ProgramInfo.CompanyLogoVisible = GetSetting("CompanyLogoVisible").ToBool();
            ProgramInfo.SplashStartY = GetSetting("SplashStartY").ToInt();
            ProgramInfo.ProgrammId = GetSetting("ProgrammID");
            ProgramInfo.ProgrammServerUpdateName = GetSetting("ProgrammServerUpdateName");

            // Defaults come first, so an absent optional key leaves the database default in place.
            SetDefaultGuids();

            // reads optional settings
            if (_appConfig.Settings.Get("PrototypeInv") != null)
            {
                // new Guid throws when the configured value is not a well-formed GUID.
                ProgramInfo.PrototypeInv = new Guid(GetSetting("PrototypeInv"));
            }

            if (_appConfig.Settings.Get("PrototypePvModule") != null)
            {
                ProgramInfo.PrototypePvModule = new Guid(GetSetting("PrototypePvModule"));
            }
            if (_appConfig.Settings.Get("PrototypeBatInv") != null)
            {
                ProgramInfo.PrototypeBatInv = new Guid(GetSetting("PrototypeBatInv"));
            }
            if (_appConfig.Settings.Get("PrototypeBat") != null)
            {
                ProgramInfo.PrototypeBat = new Guid(GetSetting("PrototypeBat"));
            }
            if (_appConfig.Settings.Get("PrototypeGenerator") != null)
            {
                ProgramInfo.PrototypeGenerator = new Guid(GetSetting("PrototypeGenerator"));
            }
            // Extension DLLs are collected only in this mode, after the other settings.
            ReadExtensionDlls();
        }

        /// <summary>
        /// Lists every *.dll directly in the application config folder, not in subfolders, as full
        /// paths. EnumerateFiles throws when that folder does not exist.
        /// </summary>
        private void ReadExtensionDlls()
        {
            var startupConfigDir = new DirectoryInfo(FswConfigPath);
            var files = startupConfigDir.EnumerateFiles("*.dll");
            ProgramInfo.ExtensionPaths = files.Select(a => a.FullName).ToArray();
        }

        /// <summary>
        /// Tests access by actually opening the file with the requested access. Any failure, such
        /// as a missing file, denied access or a file locked by another process, gives false. For
        /// FileAccess.ReadWrite the result is CanWrite.
        /// </summary>
        public bool HasFileReadOrWritePermission(string fileName, FileAccess fa)
        {
            try
            {
                using (var f = new FileStream(fileName, FileMode.Open, fa))
                {
                    return fa == FileAccess.Read ? f.CanRead : f.CanWrite;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Appends the header text, then one entry for each database file that cannot be opened for
        /// writing, each ending in a line break. Returns true only when nothing was added after the
        /// header, which assumes errorList was empty on entry; one locked database gives Count 2
        /// and false.
        /// </summary>
        public bool TestFileWriteHasPermission(List<string> errorList)
        {
            var writeHasPermission = Resources.RS_WriteHasPermission;
            var filesToCheck = new List<string>
            {
                ConfigInfo.DbUserPath,                           
                ConfigInfo.DbUserPathConsumption
            };

            errorList.Add(writeHasPermission);
            errorList.AddRange(filesToCheck
                .Where(a => !HasFileReadOrWritePermission(a, FileAccess.Write))
                .Select(a => a + Environment.NewLine));

            return errorList.Count == 1;
        }

        #region andere
        /// <summary>
        /// Colours are layered: built-in defaults, then the shared progColors.xml, then the
        /// application's progColors.xml. The second file is read only if the first succeeded, one
        /// message covers either failure, and colours assigned before a failing entry stay in
        /// place.
        /// </summary>
        private void SetMandatoryProgramValues()
        {
            LoadDefaultColors();
            var operationSuccessful = TryLoadColors();

            operationSuccessful = operationSuccessful && TryLoadFswColors();

            if (!operationSuccessful)
            {
                MessageBox.Show(Resources.RS_FehlerBeimLadenDerFarben);
            }

            // Called after all three colour sources have been applied.
            ColorsPV.Instance.InitializePaintColors();

            GuiConfig.Instance.ProgrammColors = ColorsPV.Instance;
        }

        /// <summary>
        /// Several colours reuse the BordersMainMenuFonts value. Setting every colour here first
        /// means any entry missing from the XML files still has a defined value.
        /// </summary>
        public void LoadDefaultColors()
        {
            ColorsPV.Instance.BordersMainMenuFonts = Color.FromArgb(138, 177, 229);
            ColorsPV.Instance.SeperatorInMainform = ColorsPV.Instance.BordersMainMenuFonts;
            ColorsPV.Instance.BorderColor = ColorsPV.Instance.BordersMainMenuFonts;
            ColorsPV.Instance.MenuBar = ColorsPV.Instance.BordersMainMenuFonts;
            ColorsPV.Instance.HeadersAndDiagram = Color.FromArgb(0, 73, 171);
            ColorsPV.Instance.StripedTableAndBackgroundStatusPanel = Color.FromArgb(238, 244, 248);
            ColorsPV.Instance.BorderAndHeaderWiring = Color.FromArgb(191, 211, 234);
            ColorsPV.Instance.BackGround = Color.White;
            ColorsPV.Instance.Selection = Color.FromArgb(202, 213, 226);
            ColorsPV.Instance.RedFillColor = Color.FromArgb(255, 166, 117);
            ColorsPV.Instance.RedFont = Color.FromArgb(219, 75, 0);
            ColorsPV.Instance.GreenFont = Color.FromArgb(68, 120, 64);
            ColorsPV.Instance.GreenFillColor = Color.FromArgb(189, 219, 187);
            ColorsPV.Instance.YellowFont = Color.FromArgb(237, 194, 9);
            ColorsPV.Instance.YellowFillColor = Color.FromArgb(252, 236, 171);
            ColorsPV.Instance.Hints = Color.FromArgb(151, 151, 151);
            ColorsPV.Instance.BottomPanelsBordersToolBars = Color.FromArgb(231, 231, 231);
            ColorsPV.Instance.SplashFontColor = Color.Black;
            ColorsPV.Instance.MainMenuForeColor = Color.Black;
            ColorsPV.Instance.DiagramBarBlue = Color.FromArgb(91, 155, 213);
            ColorsPV.Instance.DiagramBarGray = Color.FromArgb(165, 165, 165);
            ColorsPV.Instance.DiagramBarGreen = Color.FromArgb(112, 173, 71);
        }

        /// <summary>
        /// Returns the inner text of the setting's XML value. Get returns null for a missing key
        /// and the member access then throws, so only required keys are read here without a check.
        /// </summary>
        private string GetSetting(string setting)
        {
            return _appConfig.Settings.Get(setting).Value.ValueXml.InnerText;
        }

        /// <summary>
        /// For example, "Modul.png" resolves to &lt;exe&gt;\&lt;Application&gt;\images\Modul.png if
        /// that file exists, else to &lt;exe&gt;\images\Modul.png.
        /// </summary>
        private string InFswOrInAll(string path)
        {
            return DirOrDefaultValue(Path.Combine(ImageProjectScreenDir, path),
                Path.Combine(ImageDir, path));
        }

        /// <summary>
        /// Derives every per-session temp file path from one folder and also sets
        /// ConfigInfo.TempDir, which CleanUp deletes. The 3D paths depend on Visu3DDir and must
        /// follow it, and TempImagePath gets a fresh GUID on each call.
        /// </summary>
        private void InitTempPathes(string defaultTemp)
        {
            ConfigInfo.TempDir = defaultTemp;
            ConfigInfo.RoofTempPath = Path.Combine(defaultTemp, InternalParam.RoofName);
            ConfigInfo.EconomyZipPath = Path.Combine(defaultTemp, "economy.zip");
            ConfigInfo.DbZipPath = Path.Combine(defaultTemp, "dbConfig.db.zip");
            ConfigInfo.OffGridXmlPath = Path.Combine(defaultTemp, OffGridSettingsFileName);
            ConfigInfo.SimResultsXmlPath = Path.Combine(defaultTemp, "simulationResults.xml");
            ConfigInfo.SimResultsHourlyPath = Path.Combine(defaultTemp, "simulationResultsHourly.dat");
            ConfigInfo.VerbrauchEinzelPrio1Path = Path.Combine(defaultTemp, "consumptionSingle.csv");
            ConfigInfo.VerbrauchLastPrio1Path = Path.Combine(defaultTemp, "consumptionLoad.csv");
            ConfigInfo.VerbrauchEinzelPrio2Path = Path.Combine(defaultTemp, "consumptionSinglePrio2.csv");
            ConfigInfo.VerbrauchLastPrio2Path = Path.Combine(defaultTemp, "consumptionLoadPrio2.csv");
            ConfigInfo.VerbrauchEinzelKeinLastabwurfPath = Path.Combine(defaultTemp, "consumptionSingleWithoutLoadRedux.csv");
            ConfigInfo.VerbrauchLastKeinLastabwurfPath = Path.Combine(defaultTemp, "consumptionLoadWithoutLoadRedux.csv");
            ConfigInfo.VerbrauchImportedKeinLastabwurfPath = Path.Combine(defaultTemp, "importedConsumptionWithoutLoadRedux.csv");
            ConfigInfo.VerbrauchImportedPrio1Path = Path.Combine(defaultTemp, "importedConsumptionPrio1.csv");
            ConfigInfo.VerbrauchImportedPrio2Path = Path.Combine(defaultTemp, "importedConsumptionPrio2.csv");
            // PhotoplanDir and Visu3DDir end in .zip but are folder paths; CreateDirectories
            // creates PhotoplanDir as a directory.
            ConfigInfo.PhotoplanDir = Path.Combine(defaultTemp, "photoplan.zip");
            ConfigInfo.Visu3DDir = Path.Combine(defaultTemp, "visu3d.zip");
            ConfigInfo.ProjScreenShot3DPath = Path.Combine(ConfigInfo.Visu3DDir, "visu3dDaten");
            ConfigInfo.Visu3DModul_VerschaltungPath = Path.Combine(ConfigInfo.Visu3DDir, ProjectInfo.PH_Modul_Verschaltung);
            ConfigInfo.Visu3DImportModulflaechen = Path.Combine(ConfigInfo.Visu3DDir, ProjectInfo.PH_Visu3DImportModulflaechen);
            ConfigInfo.Visu3DProjDatenPath = Path.Combine(ConfigInfo.Visu3DDir, ProjectInfo.PH_Visu3DProjDaten);
            ConfigInfo.Visu3DKabelPath = Path.Combine(ConfigInfo.Visu3DDir, ProjectInfo.PH_Visu3DKabelDaten);
            ConfigInfo.Visu3DGeometrischeDatenPath = Path.Combine(ConfigInfo.Visu3DDir, ProjectInfo.PH_Visu3DGeometrischeDaten);
            ConfigInfo.Visu3DMoSysPath = Path.Combine(ConfigInfo.Visu3DDir, ProjectInfo.PH_Visu3DMoSysDat);
            ConfigInfo.Visu3DTempModulPath = Path.Combine(ConfigInfo.Visu3DDir, ProjectInfo.PH_Visu3DTempDat);
            ConfigInfo.Visu3DTempHorizonPath = Path.Combine(ConfigInfo.Visu3DDir, ProjectInfo.PH_Visu3DTextfile);
            ConfigInfo.Visu3DAbschGradeDirPath = Path.Combine(ConfigInfo.Visu3DDir, ProjectInfo.PH_Visu3DAbschatteData);
            ConfigInfo.Visu3DAbschGradeDiffPath = Path.Combine(ConfigInfo.Visu3DDir, ProjectInfo.PH_Visu3DAbschatteDiffData);
            ConfigInfo.Visu3DModulList = Path.Combine(ConfigInfo.Visu3DDir, ProjectInfo.PH_Visu3DModulList);
            ConfigInfo.ProjectPath = Path.Combine(defaultTemp, DefaultProjectFileName);
            ConfigInfo.RoofPath = Path.Combine(defaultTemp, ProjectInfo.RoofPathFileName);
            ConfigInfo.TariffPath = Path.Combine(defaultTemp, "tariff.xml");
            ConfigInfo.TempImagePath = Path.Combine(defaultTemp, Guid.NewGuid().ToString());
        }

        /// <summary>
        /// Sets only the paths needed before ProgramInfo is filled: the mapped app config file and
        /// the two colour files, none of which depend on ProgramInfo.
        /// </summary>
        private void SetPaths()
        {
            var baseDir = new FileInfo(ExeLocationPath).DirectoryName;
            ConfigInfo.AppConfigPath = Path.Combine(baseDir, Settings.Default.Application.Trim(), @"appConfig.exe.config");

            ConfigInfo.AnimatedMousePath = Path.Combine(FswConfigPath, "animatedMouse.xml");
            ConfigInfo.ColorsPath = Path.Combine(AlsavexConfigPath, "progColors.xml");
            ConfigInfo.ColorsFswPath = Path.Combine(FswConfigPath, "progColors.xml");
        }

        /// <summary>
        /// Prototype component GUIDs from the database defaults; InitProgramByIni may override
        /// single ones afterwards.
        /// </summary>
        private void SetDefaultGuids()
        {
            ProgramInfo.PrototypeInv = DBQuareTixDefaults.InvGridCon;
            ProgramInfo.PrototypePvModule = DBQuareTixDefaults.PvModule;
            ProgramInfo.PrototypeBatInv = DBQuareTixDefaults.BatInv;
            ProgramInfo.PrototypeBat = DBQuareTixDefaults.Bat;
            ProgramInfo.PrototypeGenerator = DBQuareTixDefaults.Generator;
        }        

        /// <summary>
        /// A missing file counts as success. A file that fails to load or holds a bad colour
        /// returns false, and values assigned before the failing entry are kept.
        /// </summary>
        private bool TryLoadFswColors()
        {
            if (File.Exists(ConfigInfo.ColorsFswPath))
            {
                try
                {
                    var document = XDocument.Load(ConfigInfo.ColorsFswPath);
                    // Wraps the root skin element so that Elements().Elements() reaches its child
                    // colour elements; a root with any other name contributes nothing.
                    var input = new XElement("skins", document.Elements("skin"));
                    // Names not listed are ignored, and a repeated name overwrites the earlier
                    // value. BlackFont sets SplashFontColor. This file cannot set BackGround or
                    // the red, green, yellow, hint and bottom panel colours.
                    foreach (var element in input.Elements().Elements())
                    {
                        if (element.Name == "BordersMainMenuFonts") { ColorsPV.Instance.BordersMainMenuFonts = GetColor(element.Value); }
                        if (element.Name == "MenuBar") { ColorsPV.Instance.MenuBar = GetColor(element.Value); }
                        if (element.Name == "BorderColor") { ColorsPV.Instance.BorderColor = GetColor(element.Value); }
                        if (element.Name == "SeperatorInMainform") { ColorsPV.Instance.SeperatorInMainform = GetColor(element.Value); }
                        if (element.Name == "HeadersAndDiagram") { ColorsPV.Instance.HeadersAndDiagram = GetColor(element.Value); }
                        if (element.Name == "Selection") { ColorsPV.Instance.Selection = GetColor(element.Value); }
                        if (element.Name == "StripedTableAndBackgroundStatusPanel") { ColorsPV.Instance.StripedTableAndBackgroundStatusPanel = GetColor(element.Value); }                        
                        if (element.Name == "BorderAndHeaderWiring") { ColorsPV.Instance.BorderAndHeaderWiring = GetColor(element.Value); }
                        if (element.Name == "BlackFont") { ColorsPV.Instance.SplashFontColor = GetColor(element.Value); }
                        if (element.Name == "MainMenuForeColor") { ColorsPV.Instance.MainMenuForeColor = GetColor(element.Value); }
                        if (element.Name == "DiagramBarBlue") { ColorsPV.Instance.DiagramBarBlue = GetColor(element.Value); }
                        if (element.Name == "DiagramBarGreen") { ColorsPV.Instance.DiagramBarGreen = GetColor(element.Value); }
                        if (element.Name == "DiagramBarGray") { ColorsPV.Instance.DiagramBarGray = GetColor(element.Value); }
                    }
                }
                catch (Exception)
                {
                    return false;
                }
                return true;
            }
            return true;
        }

        /// <summary>
        /// The file is required here: a missing file throws inside the try and returns false. It
        /// cannot set MenuBar, BorderColor or the splash font colour, which keep their defaults
        /// unless the application file sets them.
        /// </summary>
        private bool TryLoadColors()
        {
            try
            {
                var document = XDocument.Load(ConfigInfo.ColorsPath);
                var input = new XElement("skins", document.Elements("skin"));
                foreach (var element in input.Elements().Elements())
                {
                    if (element.Name == "BordersMainMenuFonts") { ColorsPV.Instance.BordersMainMenuFonts = GetColor(element.Value); }
                    if (element.Name == "SeperatorInMainform") { ColorsPV.Instance.SeperatorInMainform = GetColor(element.Value); }
                    if (element.Name == "HeadersAndDiagram") { ColorsPV.Instance.HeadersAndDiagram = GetColor(element.Value); }
                    if (element.Name == "StripedTableAndBackgroundStatusPanel") { ColorsPV.Instance.StripedTableAndBackgroundStatusPanel = GetColor(element.Value); }                    
                    if (element.Name == "BorderAndHeaderWiring") { ColorsPV.Instance.BorderAndHeaderWiring = GetColor(element.Value); }
                    if (element.Name == "BackGround") { ColorsPV.Instance.BackGround = GetColor(element.Value); }
                    if (element.Name == "Selection") { ColorsPV.Instance.Selection = GetColor(element.Value); }
                    if (element.Name == "RedFont") { ColorsPV.Instance.RedFont = GetColor(element.Value); }
                    if (element.Name == "RedFillColor") { ColorsPV.Instance.RedFillColor = GetColor(element.Value); }
                    if (element.Name == "GreenFont") { ColorsPV.Instance.GreenFont = GetColor(element.Value); }
                    if (element.Name == "GreenFillColor") { ColorsPV.Instance.GreenFillColor = GetColor(element.Value); }
                    if (element.Name == "YellowFont") { ColorsPV.Instance.YellowFont = GetColor(element.Value); }
                    if (element.Name == "YellowFillColor") { ColorsPV.Instance.YellowFillColor = GetColor(element.Value); }
                    if (element.Name == "Hints") { ColorsPV.Instance.Hints = GetColor(element.Value); }
                    if (element.Name == "BottomPanelsBordersToolBars") { ColorsPV.Instance.BottomPanelsBordersToolBars = GetColor(element.Value); }
                    if (element.Name == "MainMenuForeColor") { ColorsPV.Instance.MainMenuForeColor = GetColor(element.Value); }
                    if (element.Name == "DiagramBarBlue") { ColorsPV.Instance.DiagramBarBlue = GetColor(element.Value); }
                    if (element.Name == "DiagramBarGreen") { ColorsPV.Instance.DiagramBarGreen = GetColor(element.Value); }
                    if (element.Name == "DiagramBarGray") { ColorsPV.Instance.DiagramBarGray = GetColor(element.Value); }
                }
            }
            catch
            {
                return false;
            }
            return true;
        }        
        #endregion
        #endregion
    }
}
