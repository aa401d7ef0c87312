/*
 * Holds, for the whole process, the file and directory paths that the rest of the program reads:
 * configuration, database, weather, image, document, 3D visualisation, consumption and temporary
 * files. Most members are plain static auto-properties that start as null (or Guid.Empty / false)
 * and must be assigned elsewhere before use. A few getters instead compute a path on every read,
 * either by joining a stored directory with a resource or setting name, or by checking the disk
 * and preferring the Fsw directory over the default one. Those directories must therefore be set
 * first, because Path.Combine throws ArgumentNullException when handed a null part. GetConfigXml
 * and GetConfigXmlFromTo unpack a password-protected archive into a target directory on demand,
 * and RoofFileNames lists roof model files found in TempDir.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using QuareTix.Common.UnitConversion;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.Main.ProgramConfiguration
{
    /// <summary>
    /// Has no instance state: every value is static, so any assignment is seen by all callers in
    /// the process until it is overwritten.
    /// </summary>
    public static class ConfigInfo
    {
        /// <summary>
        /// Every accessor in this class carries MethodImplOptions.NoInlining, so the JIT keeps each
        /// get and set as a separate call instead of copying its body into the caller; the settable
        /// ones only store and return a value.
        /// </summary>
        public static string AdressFormatePath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string AnimatedMousePath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string EconomyNaZipPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Reads as Guid.Empty until something assigns it.
        /// </summary>
        public static Guid SessionId { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string AppConfigPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ColorsFswPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ColorsPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Directory that CountryCodePath and AlsavexConfigPath build on; it must be non-null
        /// before either getter is read.
        /// </summary>
        public static string ConfigDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Checked before ConfigDir by AlsavexConfigPath; when the combined directory exists here,
        /// it takes precedence.
        /// </summary>
        public static string ConfigFswDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Archive that GetConfigXml extracts from; it has to be set, along with TempDir, before
        /// that method is called.
        /// </summary>
        public static string ConfigZip { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ConstraintsPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ConsumptionUserDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string AdditionalUserDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Rebuilt on every read from ConfigDir and a resource file name, with no existence check,
        /// so the path it returns may point to a file that is not there.
        /// </summary>
        public static string CountryCodePath { [MethodImpl(MethodImplOptions.NoInlining)] get { return Path.Combine(ConfigDir, Properties.Resources.RS_CountrycodesDeu); } }
        public static string DbConfigPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DbConsumptionConfigPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DbConsumptionDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DbDefaultsPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DbFile { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DbUserDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DbUserPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DbUserPathConsumption { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Held next to DbUserPath as a separate value; nothing in this class derives one from the
        /// other.
        /// </summary>
        public static string DbUserPath31 { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DbZipPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DownloadLink { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DefaultValuesUserPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string MeteoDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Fallback directory used by HandbuchPath, LizenzPath and PhotoPlanVideoPath.
        /// </summary>
        public static string DocumentsDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Preferred directory for HandbuchPath and LizenzPath: a document found here wins over the
        /// one in DocumentsDir.
        /// </summary>
        public static string DocumentsFswDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string EconomyZipPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string FeaturesXml { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string UnitConverterData { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Checks the disk on each read: when the manual exists under DocumentsFswDir that path is
        /// returned, otherwise the DocumentsDir path is returned even if no file exists there
        /// either.
        /// </summary>
        public static string HandbuchPath { [MethodImpl(MethodImplOptions.NoInlining)] get { return File.Exists(Path.Combine(DocumentsFswDir, Properties.Resources.RS_HandbuchPVexpressPdf)) ? Path.Combine(DocumentsFswDir, Properties.Resources.RS_HandbuchPVexpressPdf) : Path.Combine(DocumentsDir, Properties.Resources.RS_HandbuchPVexpressPdf); } }
        /// <summary>
        /// Same preference as HandbuchPath, but tests Directory.Exists, so the settings value is
        /// treated as a directory name under ConfigFswDir, falling back to ConfigDir.
        /// </summary>
        public static string AlsavexConfigPath { [MethodImpl(MethodImplOptions.NoInlining)] get { return Directory.Exists(Path.Combine(ConfigFswDir, Properties.Settings.Default.ALSAVEX)) ? Path.Combine(ConfigFswDir, Properties.Settings.Default.ALSAVEX) : Path.Combine(ConfigDir, Properties.Settings.Default.ALSAVEX); } }
        /// <summary>
        /// The setting is trimmed before use, so stray spaces do not end up in the folder name. For
        /// example, with StartUpDir "C:\App" and setting " X ", the getter first tries
        /// C:\App\X\Help\&lt;chm&gt; and, if that file is missing, returns C:\App\Help\&lt;chm&gt;
        /// without checking it.
        /// </summary>
        public static string HelpPath { [MethodImpl(MethodImplOptions.NoInlining)] get { return File.Exists(Path.Combine(StartUpDir, Properties.Settings.Default.Application.Trim(), @"Help", Properties.Resources.RS_PvsolChm)) ? Path.Combine(StartUpDir, Properties.Settings.Default.Application.Trim(), @"Help", Properties.Resources.RS_PvsolChm) : Path.Combine(StartUpDir, @"Help", Properties.Resources.RS_PvsolChm); } }
        public static string InterUpdateUrl { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// False until assigned.
        /// </summary>
        public static Boolean TestMode { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageBackPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageBatterieConfigPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageBatterieInvConfigPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageBatterieWrPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageBatterieSystem { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageCablePath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImagePlanPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageCompanyPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageCompanyTopPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageEconomyPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageFehlerPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageHeaderPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageInfoPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageKeineSimulationPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageModulPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Image3DVisuPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageModulVerschaltungPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageNextPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImagePfeilAufPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImagePfeilZuPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageProjectSelection { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageProjectdataPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImagePVVolleinspeisungPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImagePVUeberschussPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImagePVBatteriePath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageResultsPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageSimulationPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageSMAAnlagePath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageSMAAnlageBackupPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageSplashPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageTitelbildPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageVerbrauchPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageWarnungPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageWelcomePagePath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageLeftWelcomePagePath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageWelcomePath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ImageZusatzgeneratorPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Stored on its own; the Image…Path properties around it are separate settable values and
        /// are not derived from it here.
        /// </summary>
        public static string ImagesDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string IniDefaultPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string IniPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Follows the HandbuchPath pattern: DocumentsFswDir first when the file exists there,
        /// DocumentsDir otherwise.
        /// </summary>
        public static string LizenzPath { [MethodImpl(MethodImplOptions.NoInlining)] get { return File.Exists(Path.Combine(DocumentsFswDir, Properties.Resources.RS_LizenzvertragPdf)) ? Path.Combine(DocumentsFswDir, Properties.Resources.RS_LizenzvertragPdf) : Path.Combine(DocumentsDir, Properties.Resources.RS_LizenzvertragPdf); } }
        public static string MeteoDefaultPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string MyDocumentsDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string NecTable { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string OffGridResultsXmlPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string OffGridXmlPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string OffGridDefaultPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Always under DocumentsDir with no Fsw preference and no existence check, unlike the
        /// manual and licence paths.
        /// </summary>
        public static string PhotoPlanVideoPath { [MethodImpl(MethodImplOptions.NoInlining)] get { return Path.Combine(DocumentsDir, Properties.Resources.RS_VideoAuswahl); } }
        public static string PhotoplanDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }

        /// <summary>Captions of a wizard's closing and next buttons (battery cluster configuration).</summary>
        public static string okButtonName => Properties.Resources.ResourceManager.GetString(nameof(okButtonName), Properties.Resources.Culture);

        /// <summary>
        /// Looked up on every read via ResourceManager, using the property's own name as the
        /// resource key and Properties.Resources.Culture as the culture; if that key is absent for
        /// the culture chain, GetString returns null.
        /// </summary>
        public static string volgendButtonName => Properties.Resources.ResourceManager.GetString(nameof(volgendButtonName), Properties.Resources.Culture);
        public static string Visu3DDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string PhotoplanHelpDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Uses the same resource file name as PhotoPlanVideoPath but under PhotoplanHelpDir, so
        /// the two differ only by directory.
        /// </summary>
        public static string PhotoplanHelpVideoPath { [MethodImpl(MethodImplOptions.NoInlining)] get { return Path.Combine(PhotoplanHelpDir, Properties.Resources.RS_VideoAuswahl); } }
        public static string ProjectDefaultValuesPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ProjectPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ProjScreenShot3DPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Visu3DModul_VerschaltungPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Visu3DImportModulflaechen { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Visu3DProjDatenPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Visu3DKabelPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Visu3DGeometrischeDatenPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Visu3DModulList { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Visu3DMoSysPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Visu3DTempModulPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Visu3DTempHorizonPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Visu3DAbschGradeDirPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string Visu3DAbschGradeDiffPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string ReportPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string RoofPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string RoofTempPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string SimResultsXmlPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string SimResultsHourlyPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Base directory for HelpPath; both HelpPath candidates are built on it.
        /// </summary>
        public static string StartUpDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string TariffPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        /// <summary>
        /// Shared working directory: GetConfigXml extracts into it and RoofFileNames searches it,
        /// so anything one writes there is visible to the other.
        /// </summary>
        public static string TempDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DefaultTempDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string DefaultProjectPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string TempImagePath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string UserDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string UserProjectsDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string UserExamplesProjectsDir { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string VerbrauchEinzelKeinLastabwurfPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string VerbrauchEinzelPrio1Path { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string VerbrauchEinzelPrio2Path { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string VerbrauchLastKeinLastabwurfPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string VerbrauchImportedKeinLastabwurfPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string VerbrauchImportedPrio1Path { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string VerbrauchImportedPrio2Path { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string VerbrauchLastPrio1Path { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string VerbrauchLastPrio2Path { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        public static string VerbraucherDefinitionXsdPath { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        
        /// <summary>
        /// Convenience overload that extracts from ConfigZip into TempDir; it returns the path
        /// where fileName is expected inside TempDir.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetConfigXml(string fileName)
        {
            return GetConfigXmlFromTo(fileName, ConfigZip, TempDir);
        }

        /// <summary>
        /// Zum Entpacken aus der Config.alsavex
        /// oder einer *.deu/*.ger
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetConfigXmlFromTo(string fileName, string from, string to)
        {
            // The target path is computed before any extraction, so the same string is returned
            // whether the file was already present or has just been unpacked.
            string path = Path.Combine(to, fileName);
            // A file already sitting in the target directory short-circuits the call: the archive
            // is not opened, so an earlier extracted copy is returned as is, even if the archive
            // has changed since.
            if (File.Exists(path))
            {
                return path;
            }

            // The archive password comes from AlsavexConfigPath's neighbouring DB helper, ZipPw();
            // the using block disposes the ZipFile, releasing the archive file once extraction
            // ends.
            using (Ionic.Zip.ZipFile cfg = new Ionic.Zip.ZipFile(from) { Password = QuareTix.PV.DB.AlsavexConnectionStrings.ZipPw() })
            {
                // Extracts every entry, not just fileName, and overwrites silently any same-named
                // files already in the target. After the first call, later requests for other
                // entries of the same archive are served by the File.Exists check without
                // reopening it.
                cfg.ExtractAll(to, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently);
            }

            // If the archive held no entry of that name, this path still comes back, so callers
            // may receive a path to a file that does not exist.
            return path;
        }

        /// <summary>
        /// Returns full paths of roof model files in TempDir, preferring .x3d files and falling
        /// back to .osm files only when no .x3d is found.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string[] RoofFileNames()
        {
            // Searches only the top level of TempDir; Directory.GetFiles throws
            // DirectoryNotFoundException if TempDir does not exist and ArgumentNullException if it
            // is null. With a three-letter extension in the pattern, Windows also matches longer
            // extensions that start with it, such as ".x3dv".
            string[] roofFiles = Directory.GetFiles(TempDir, "*.x3d");

            // Any .x3d file, even just one, suppresses the .osm search entirely, so the two file
            // types are never returned together.
            if (roofFiles.Length == 0) 
            {
              // Unlike the .x3d search, this one recurses into all subdirectories; when it also
              // finds nothing, an empty array is returned rather than null.
              roofFiles = Directory.GetFiles(TempDir, "*.osm", SearchOption.AllDirectories);
            }

            return roofFiles;
        }

        public static string RoofGraficFileName { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }
        
        /// <summary>
        /// Returns primary when a file exists at that path, otherwise secundary without checking
        /// it, which mirrors the inline choice in HandbuchPath and LizenzPath.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static string FileExistsIfNotThenSec(string primary, string secundary) => File.Exists(primary) ? primary : secundary;
        
        /// <summary>
        /// Directory counterpart of FileExistsIfNotThenSec, matching the test that
        /// AlsavexConfigPath does inline.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static string DirExistsIfNotThenSec(string primary, string secundary) => Directory.Exists(primary) ? primary : secundary;
    }
}
