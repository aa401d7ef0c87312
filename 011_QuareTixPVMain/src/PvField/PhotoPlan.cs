/*
 * Runs an external photo-planning program for one module area, identified by a Guid, and reads
 * back what it produces. Each area gets its own folder, named after its Guid, under the configured
 * photoplan directory. StartPhotoplan first computes a cell grid, then writes an INI-style input
 * file describing the module in eight frame colours, then launches the executable found through a
 * registry value and blocks until it exits. The output files are named after the area's sanitised
 * name, which is re-read on every access. That is why renaming or copying an area renames files by
 * that prefix. Results parses the result file lazily and caches it in a PhotoPlanResults instance
 * until StartPhotoplan replaces it.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;
using System.Diagnostics;
using System.Text;
using System.Text.RegularExpressions;
using System.Security.Permissions;
using Microsoft.Win32;
using QuareTix.Common;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Units;

namespace QuareTix.PV.Main.PvField
{
    public class PhotoPlan
    {
        /// <summary>
        /// Only computes the folder path and does not create the folder; StartPhotoplan and Copy
        /// create it when needed.
        /// </summary>
        public PhotoPlan(Guid modulFlaeche)
        {
            Dir = GetModulflaecheSubDirPath(modulFlaeche);
            _parentModulflaecheGuid = modulFlaeche;
            _photoPlanResult = new PhotoPlanResults();
        }

        /// <summary>
        /// PhotoPlanExe returns an empty string when the registry lookup fails, and File.Exists on
        /// an empty string is false, so a missing key reports the program as not installed.
        /// </summary>
        public static bool IsInstalled
        {
            get
            {
                return File.Exists(PhotoPlanExe);
            }
        }

        private Guid _parentModulflaecheGuid;

        public string Dir { get; private set; }

        public bool HasValidResultFile
        {
            get
            {
                // The && short-circuits, so Results (which parses the file) is only touched when
                // the file exists; a result that parsed to zero modules, or never parsed and kept
                // the default 0, counts as invalid.
                return File.Exists(_numberOfModulesResultsFilePath) && this.Results.NumberOfModules != 0;
            }
        }

        public string ImgResultPath
        {
            get
            {
                // _modulflaeche looks up the current area name each time, so this path follows
                // renames of the area.
                return Path.Combine(Dir, this._modulflaeche + DataConvertExtensionClass.ConvertToUTF(52371));
            }
        }

        public string IniPath
        {
            get { return Path.Combine(Dir, DataConvertExtensionClass.ConvertToUTF(52467)); }
        }

        public bool PhotoPlanPictureExists()
        {
            // Both the collage image and the result image must be present.
            return File.Exists(this.CollageImage) && File.Exists(this.ImgResultPath);
        }

        public void RenameFiles(string oldName, string newName)
        {
            // Both names go through the same sanitising as the names used when the files were
            // created, so the prefix match below lines up.
            newName = PhotoPlan.GetValidFilenName(newName);
            oldName = PhotoPlan.GetValidFilenName(oldName);
            DirectoryInfo di = new DirectoryInfo(this.Dir);
            if (!di.Exists)
                return;
            // Drops the last character of newName one at a time until the full path with the fixed
            // suffix is shorter than 260 characters, the classic Windows path length limit.
            while(Path.Combine(Dir, newName, DataConvertExtensionClass.ConvertToUTF(52633)).Length >= 260)
                newName = newName.Substring(0, newName.Length - 1);
            // Shortening can make newName equal oldName; then there is nothing to rename.
            if (oldName == newName)
                return;
            // Only files whose names start with oldName and match the fixed pattern are touched;
            // the rest of each name after the prefix is kept.
            foreach (FileInfo fi in di.GetFiles(oldName + DataConvertExtensionClass.ConvertToUTF(52651)))
            {
                // Only the leading oldName prefix of the file name is replaced.
                string newFile = Path.Combine(Dir, newName + fi.Name.Substring(oldName.Length));
                // File.Move throws when the target exists, so an existing file with the new name
                // is deleted first and the moved file wins.
                if (File.Exists(newFile))
                {
                    File.Delete(newFile);
                }
                File.Move(fi.FullName, newFile);
            }
        }

        public void StartPhotoplan()
        {
            // Returns silently without running anything when the executable cannot be found.
            if (!IsInstalled)
                return;

            if(!Directory.Exists(Dir))
            {
                Directory.CreateDirectory(Dir);
            }

            // A fresh results object clears the cached flag, so the next Results read parses the
            // new output instead of the previous run's.
            _photoPlanResult = new PhotoPlanResults();
            // Must run before CreateIniFile, because GetModuletype, called for every colour entry
            // in the INI, reads frametiles_H and frametiles_V.
            this.CalculateNumModules();
            this.CreateIniFile();

            // The arguments combine the INI path, a country code from resources and the unit
            // string for the current unit system.
            ProcessStartInfo processInfo = new ProcessStartInfo(PhotoPlanExe)
                {
                    Arguments = string.Format(DataConvertExtensionClass.ConvertToUTF(52723), this.IniPath, Main.Properties.Resources.RS_PhotoPlanLaenderCode, GetPhotoPlanUnits())
                };

            using (Process process = Process.Start(processInfo))
            {
                // Blocks the calling thread until the external program closes; its result file is
                // read afterwards through Results.
                process.WaitForExit();
            }
        }

        /// <summary>
        /// Cell grid along the long side (H) and the short side (V), written by CalculateNumModules
        /// and read by GetModuletype; both stay 1 when CalculateNumModules returns early.
        /// </summary>
        int frametiles_H, frametiles_V;

        void CalculateNumModules()
        {
            Products_PVModule module = ModelClass.Instance.PVModule.GetModulfeld(_parentModulflaecheGuid).Modul;

            double Anzahl_Zellen_P = Convert.ToDouble(module.CellCount);
            frametiles_V = 1;
            frametiles_H = 1;
            double mod_laenge = Convert.ToDouble(module.Width);
            double mod_breite = Convert.ToDouble(module.Height);

            // Cell types listed in HasMorePvCellsOnWidth keep the 1×1 grid; GetModuletype appends
            // a different fixed suffix for them instead.
            bool hasMorePvCellsOnWidth = HasMorePvCellsOnWidth(GetPhotoPlanCellTypIdFromPvCellType(module));
            if (hasMorePvCellsOnWidth)
                return;

            // A missing cell count is replaced by 72 on the shared module object itself, so the
            // change is visible to other code that reads this module.
            if (module.CellCount < 1)
            {
                module.CellCount = 72;
                Anzahl_Zellen_P = Convert.ToDouble(module.CellCount);
            }

            // A zero height or width leaves the 1×1 grid and avoids dividing by zero when the side
            // ratio is computed below.
            if (module.Height == 0 || module.Width == 0 || module.CellCount < 1)
                return;

            // Die längere Seite wird dazu genommen. Damit man die Relation kennt
            double relation = Math.Max(mod_breite, mod_laenge) / Math.Min(mod_breite, mod_laenge);

            int typ = GetPhotoPlanCellTypIdFromPvCellType(module);
            // Sonderfälle
            // Amorphous
            if (typ == ((int)PVCellTypNames.EnumCellTyp.Amorph_Passend))
            {
                // The stored CellCount changes here, and the grid below uses the same new count.
                module.CellCount = relation.Round(0).ToInt();
                // Example: relation 5.6 gives CellCount 6; faktor is sqrt(6 / 5.6) ≈ 1.03, so the
                // grid becomes V = 1 and H = 6.
                Anzahl_Zellen_P = Convert.ToDouble(module.CellCount);
            }

            // Example: a 1000 × 2000 module with 72 cells gives relation 2 and faktor sqrt(36) =
            // 6, so V = 6 and H = 72 / 6 = 12. With 60 cells and relation 1.65: 60 / 1.65 ≈ 36.36,
            // sqrt ≈ 6.03, so V = 6 and H = 10.
            double faktor = Math.Sqrt(Anzahl_Zellen_P / relation);

            // A faktor that rounds to 0 (very few cells against a large relation) is raised to 1,
            // so the division on the next line stays valid.
            frametiles_V = Math.Max(1, faktor.Round(0).ToInt());
            frametiles_H = (Anzahl_Zellen_P / frametiles_V).Round(0).ToInt();

            // fehler bei einem Modul ohne schwarzen Rand
            int shortSide = Math.Min(frametiles_H, frametiles_V);
            frametiles_H = Math.Max(frametiles_H, frametiles_V);
            frametiles_V = shortSide;
        }

        private string CheckNull(double? toBeConverted)
        {
            // Scales by 1/1000, so 1650 becomes 1.65, formatted in the current culture before the
            // fixed replacement; a null input passes through Convert.ToString(object) and yields
            // an empty string.
            return Convert.ToString(toBeConverted / 1000).Replace(DataConvertExtensionClass.ConvertToUTF(52775), DataConvertExtensionClass.ConvertToUTF(52781));
        }

        private string GetModuletype()
        {
            QuareTix.PV.Contracts.Model.Products_PVModule prod = ModelClass.Instance.PVModule.GetModulfeld(_parentModulflaecheGuid).Modul;
            // Each Format call wraps the previous result, adding in order width, height, depth, V
            // tiles, H tiles and frame width; the order of these calls sets the order of the
            // values in the output.
            string result = string.Format(DataConvertExtensionClass.ConvertToUTF(52813), CheckNull(prod.Width));
            result = string.Format(DataConvertExtensionClass.ConvertToUTF(52855), result, CheckNull(prod.Height));
            result = string.Format(DataConvertExtensionClass.ConvertToUTF(52905), result, CheckNull(prod.DepthOfPanel));
            result = string.Format(DataConvertExtensionClass.ConvertToUTF(52955), result, Convert.ToString(frametiles_V));
            result = string.Format(DataConvertExtensionClass.ConvertToUTF(52987), result, Convert.ToString(frametiles_H));
            result = string.Format(DataConvertExtensionClass.ConvertToUTF(53019), result, CheckNull(prod.WidthOfFrame));
            if (HasMorePvCellsOnWidth(GetPhotoPlanCellTypIdFromPvCellType(prod)))
            {
                result = result + DataConvertExtensionClass.ConvertToUTF(53129);
            }
            else
            {
                result = result + DataConvertExtensionClass.ConvertToUTF(53081);
            }

            return result;

        }

        bool HasMorePvCellsOnWidth(int cellTypeId)
        {
            // These four cell types skip the grid calculation in CalculateNumModules and get the
            // other suffix in GetModuletype.
            return cellTypeId == (int)PVCellTypNames.EnumCellTyp.Energiedach ||
                   cellTypeId == (int)PVCellTypNames.EnumCellTyp.quadratisch_gehaftet ||
                   cellTypeId == (int)PVCellTypNames.EnumCellTyp.quadratisch ||
                   cellTypeId == (int)PVCellTypNames.EnumCellTyp.narrow_rectangular;
        }

        string GetModuleFrametype(int value)
        {
            // Standard cells and Amorph_Passend_fx3 share one frame type string; an id not listed
            // here yields an empty string.
            if (value == (int)PVCellTypNames.EnumCellTyp.Konventionelle_Zelle_Standard || value == (int)PVCellTypNames.EnumCellTyp.Amorph_Passend_fx3)
                return DataConvertExtensionClass.ConvertToUTF(53179);

            if (value == (int)PVCellTypNames.EnumCellTyp.Amorph)
                return DataConvertExtensionClass.ConvertToUTF(53363);

            if (value == (int)PVCellTypNames.EnumCellTyp.Energiedach)
                return DataConvertExtensionClass.ConvertToUTF(53655);

            if (value == (int)PVCellTypNames.EnumCellTyp.Konventionelle_Zelle_Standard_Blau)
                return DataConvertExtensionClass.ConvertToUTF(53939);

            if (value == (int)PVCellTypNames.EnumCellTyp.Speziell_reduziert)
                return DataConvertExtensionClass.ConvertToUTF(54223);

            if (value == (int)PVCellTypNames.EnumCellTyp.Hocheffiziente_Zelle)
                return DataConvertExtensionClass.ConvertToUTF(54507);

            if (value == (int)PVCellTypNames.EnumCellTyp.CIS_Zelle)
                return DataConvertExtensionClass.ConvertToUTF(54791);

            if (value == (int)PVCellTypNames.EnumCellTyp.quadratisch_gehaftet)
                return DataConvertExtensionClass.ConvertToUTF(55075);

            if (value == (int)PVCellTypNames.EnumCellTyp.quadratisch)
                return DataConvertExtensionClass.ConvertToUTF(55359);

            if (value == (int)PVCellTypNames.EnumCellTyp.Amorph_Passend)
                return DataConvertExtensionClass.ConvertToUTF(55643);

            if (value == (int)PVCellTypNames.EnumCellTyp.narrow_rectangular)
                return DataConvertExtensionClass.ConvertToUTF(55927);


            return string.Empty;
        }

        private string GetPhotoPlanUnits()
        {
            // USmetric selects one fixed unit string, and every other unit system selects the
            // other.
            return (UnitSystems.CurrentSystem == Units.UnitEnum.USmetric ?
                DataConvertExtensionClass.ConvertToUTF(56211) :
                DataConvertExtensionClass.ConvertToUTF(56195));
        }

        public PhotoPlanResults Results
        {
            get
            {
                // Called on every get, but ReadReturnFile returns at once after a successful parse
                // of the main layout. The fallback layout does not set that flag, so it is re-read
                // on each access.
                _photoPlanResult.ReadReturnFile(_numberOfModulesResultsFilePath);
                return _photoPlanResult;
            }
        }

        private void CreateIniFile()
        {
            // FileInfo.Create overwrites an existing INI, so each run starts from a fresh file.
            using (FileStream fileStream = new FileInfo(this.IniPath).Create())
            using (StreamWriter sw = new StreamWriter(fileStream, Encoding.GetEncoding(DataConvertExtensionClass.ConvertToUTF(57599))))
            {
                QuareTix.PV.Contracts.Model.Products_PVModule prod = ModelClass.Instance.PVModule.GetModulfeld(_parentModulflaecheGuid).Modul;

                // The index of each colour becomes its entry number in the INI;
                // FilterModuleFrameColors maps the same resource strings back to fixed codes.
                string[] frameColors = new string[] { 
                    QuareTix.PV.Main.Properties.Resources.RS_Weiss,
                    QuareTix.PV.Main.Properties.Resources.RS_Weissmatt,
                    QuareTix.PV.Main.Properties.Resources.RS_Grau,
                    QuareTix.PV.Main.Properties.Resources.RS_Graumatt,
                    QuareTix.PV.Main.Properties.Resources.RS_Anthrazit,
                    QuareTix.PV.Main.Properties.Resources.RS_Anthrazitmatt,
                    QuareTix.PV.Main.Properties.Resources.RS_Schwarz,
                    QuareTix.PV.Main.Properties.Resources.RS_Schwarzmatt};

                // Header lines: a flag telling whether a collage image already exists, then the
                // area name, the image and result paths, and the help video path.
                List<string> lf = new List<string>
                {
                    DataConvertExtensionClass.ConvertToUTF(50799),
                    DataConvertExtensionClass.ConvertToUTF(57623) + (File.Exists(this.CollageImage) ? DataConvertExtensionClass.ConvertToUTF(57651) : DataConvertExtensionClass.ConvertToUTF(57641)),
                    DataConvertExtensionClass.ConvertToUTF(57667) + this._modulflaeche,
                    DataConvertExtensionClass.ConvertToUTF(57689) + this.CollageImage,
                    DataConvertExtensionClass.ConvertToUTF(57719) + this._imageName,
                    DataConvertExtensionClass.ConvertToUTF(57751) + this.ImgResultPath,
                    DataConvertExtensionClass.ConvertToUTF(57783) + this._numberOfModulesResultsFilePath,
                    DataConvertExtensionClass.ConvertToUTF(57809) + ProgramConfiguration.ConfigInfo.PhotoplanHelpVideoPath
                };
                // Appends five lines per colour, giving eight entries that differ only in their
                // number, display name and colour code. The product ID, frame type and geometry
                // are identical in each entry.
                for (int i = 0; i <= frameColors.Length - 1; i++)
                {
                    lf.Add(string.Format(DataConvertExtensionClass.ConvertToUTF(57841), Convert.ToString(i)));
                    lf.Add(string.Format(DataConvertExtensionClass.ConvertToUTF(57865), prod.Name, QuareTix.PV.Main.Properties.Resources.RS_Rahmenfarbe, frameColors[i]));
                    lf.Add(DataConvertExtensionClass.ConvertToUTF(57903) + prod.ID);
                    lf.Add(string.Format(DataConvertExtensionClass.ConvertToUTF(57913), GetModuleFrametype(GetPhotoPlanCellTypIdFromPvCellType(prod)), FilterModuleFrameColors(frameColors[i])));
                    lf.Add(DataConvertExtensionClass.ConvertToUTF(57957) + GetModuletype());
                }
                foreach (string line in lf)
                {
                    sw.WriteLine(line);
                }
            }
        }

        private int GetPhotoPlanCellTypIdFromPvCellType(Products_PVModule module)
        {
            // Maps the module's cell type Guid to the numeric id that all the cell type
            // comparisons in this class use.
            return PVCellTypNames.GetIdForCellTypeGuidForPhotoplan(module.PV_CellType.ID);
        }

        #region Resultfiles
        /// <summary>
        /// Replaced by the constructor and by StartPhotoplan; its cached flag decides whether
        /// Results re-parses the file.
        /// </summary>
        PhotoPlanResults _photoPlanResult = new PhotoPlanResults();

        string _imageName
        {
            get
            {
                return Path.Combine(Dir, _modulflaeche + DataConvertExtensionClass.ConvertToUTF(58119));
            }
        }

        string _modulflaeche
        {
            get
            {
                // Reads the area name from the model on every access and sanitises it; every
                // derived file path in this class is built from this value.
                return GetValidFilenName(ModelClass.Instance.PVModule.GetModulfeld(_parentModulflaecheGuid).ModulflaechenName);
            }
        }

        string _numberOfModulesResultsFilePath
        {
            get { return Path.Combine(Dir, _modulflaeche + DataConvertExtensionClass.ConvertToUTF(57971)); }
        }

        static string PhotoPlanExe
        {
            get
            {

                try
                {
                    // OpenSubKey returns null for a missing key, so the resulting exception, like
                    // a missing value, falls into the catch and yields an empty path.
                    using (RegistryKey myKey = Registry.LocalMachine.OpenSubKey(DataConvertExtensionClass.ConvertToUTF(58005)))
                    {
                        return myKey.GetValue(DataConvertExtensionClass.ConvertToUTF(58113)).ToString();
                    }
                }
                catch (Exception)
                {
                    return string.Empty;
                }
            }
        }

        string CollageImage
        {
            get
            {
                return Path.Combine(Dir, _modulflaeche + DataConvertExtensionClass.ConvertToUTF(58139));
            }
        }

        #endregion

        string FilterModuleFrameColors(string color)
        {
            // Compares against the same resource strings placed in frameColors, so each of the
            // eight entries finds a code; any other text yields an empty string.
            if (color == Main.Properties.Resources.RS_Weiss)
                return DataConvertExtensionClass.ConvertToUTF(58145);

            if (color == Main.Properties.Resources.RS_Weissmatt)
                return DataConvertExtensionClass.ConvertToUTF(58225);

            if (color == Main.Properties.Resources.RS_Grau)
                return DataConvertExtensionClass.ConvertToUTF(58303);

            if (color == Main.Properties.Resources.RS_Graumatt)
                return DataConvertExtensionClass.ConvertToUTF(58383);

            if (color == Main.Properties.Resources.RS_Anthrazit)
                return DataConvertExtensionClass.ConvertToUTF(58463);

            if (color == Main.Properties.Resources.RS_Anthrazitmatt)
                return DataConvertExtensionClass.ConvertToUTF(58543);

            if (color == Main.Properties.Resources.RS_Schwarz)
                return DataConvertExtensionClass.ConvertToUTF(58623);

            if (color == Main.Properties.Resources.RS_Schwarzmatt)
                return DataConvertExtensionClass.ConvertToUTF(58703);

            return string.Empty;
        }

        #region Copy

        /// <summary>
        /// Copy current PhotoPlan images and results to a new Modulflaeche. (ID = newModulfeldId, Name = newModulfeldName)
        /// </summary>
        /// <param name="newModulfeldId">The new modulfeld ID.</param>
        /// <param name="newModulfeldName">New name of the modulfeld.</param>
        public void Copy(Guid newModulfeldId, string newModulfeldName)
        {
            // Nothing is copied when the source area never had a folder.
            if (!Directory.Exists(Dir))
            {
                return;
            }

            string newDir = GetModulflaecheSubDirPath(newModulfeldId);
            // CreateDirectory does nothing if the folder exists; File.Copy below does not
            // overwrite, so a file with the same name already in the target folder makes it throw.
            Directory.CreateDirectory(newDir);

            foreach (string filePath in Directory.GetFiles(Dir))
            {
                FileInfo fileInfo = new FileInfo(filePath);
                File.Copy(filePath, Path.Combine(newDir, fileInfo.Name));
            }

            // The copies still carry the source area's name as their prefix, so a PhotoPlan for
            // the target id renames them from _modulflaeche, the source name, to the new name.
            PhotoPlan photoPlan = new PhotoPlan(newModulfeldId);

            photoPlan.RenameFiles(_modulflaeche, newModulfeldName);
        }

        public static void DeleteAll()
        {
            // Recursively removes the whole photoplan root, including the folders of every area.
            if (Directory.Exists(ProgramConfiguration.ConfigInfo.PhotoplanDir))
                Directory.Delete(ProgramConfiguration.ConfigInfo.PhotoplanDir, true);
        }

        public void DeleteFolder()
        {
            // Removes only this area's folder and everything in it.
            string path = GetModulflaecheSubDirPath(this._parentModulflaecheGuid);
            if (Directory.Exists(path))
                Directory.Delete(path, true);
        }
        #endregion

        #region MoveExistingFilesToSubDir

        public static void MoveFilesToSubDir(Guid idModulflaeche1)
        {
            // Operation already done if this subfolder exists!
            if (!Directory.Exists(ProgramConfiguration.ConfigInfo.PhotoplanDir))
                return;


            string subFolderForModulflaeche = PhotoPlan.GetModulflaecheSubDirPath(idModulflaeche1);
            // An existing subfolder means the files were already moved, so the move happens at
            // most once per area id.
            if (Directory.Exists(subFolderForModulflaeche))
                return;

            Directory.CreateDirectory(subFolderForModulflaeche);

            // Only files lying directly in the root are moved; existing subfolders of other areas
            // stay where they are.
            foreach (string filename in Directory.GetFiles(ProgramConfiguration.ConfigInfo.PhotoplanDir))
            {
                FileInfo file = new FileInfo(filename);
                File.Move(filename, Path.Combine(subFolderForModulflaeche, file.Name));
            }
        }
        #endregion

        /// <summary>
        /// Holds the parsed result file; resultsReadIn stays false until the main layout parses,
        /// which makes the object read the file at most once on that path.
        /// </summary>
        public class PhotoPlanResults
        {
            bool resultsReadIn = false;

            #region Properties

            public bool HasMehrereModulflaechen { get; set; }

            public int ModulesTilt { get; set; }

            public string[] Modulkoordinaten
            {
                get;
                set;
            }

            public string[] Dachkoordinaten
            {
                get;
                set;
            }

            public int NumberOfModules { get; set; }

            #endregion
            public PhotoPlanResults()
            {
                this.resultsReadIn = false;
            }

            public bool ReadReturnFile(string path)
            {
                if (resultsReadIn)
                {
                    return true;
                }

                try
                {
                    XmlDocument document = new XmlDocument();
                    // With a null resolver the loader does not fetch external DTDs or entities
                    // that the file refers to.
                    document.XmlResolver = null;
                    document.Load(path);
                    XmlElement el = document.DocumentElement;
                    // More than one child under the root element is taken to mean that the file
                    // covers several module areas.
                    this.HasMehrereModulflaechen = el.ChildNodes.Count > 1;

                    XmlNode node = el.SelectSingleNode(DataConvertExtensionClass.ConvertToUTF(61369));

                    // Attributes are read by position, not by name, so their order in the file
                    // matters. Here the second attribute holds the tilt; for example "29.6" rounds
                    // to 30.
                    string tilt = node.Attributes.Item(1).Value;
                    double dTilt = tilt.ToDouble();
                    this.ModulesTilt = dTilt.Round(0).ToInt();
                    NumberOfModules = 0;

                    Dachkoordinaten = new string[node.ChildNodes.Count];
                    Modulkoordinaten = new string[node.ChildNodes.Count];

                    // Each child node contributes its module count (fifth attribute) to the total,
                    // plus one roof coordinate string (seventh attribute) and one module
                    // coordinate string (sixth attribute), stored at the same index.
                    for (int i = 0; i < node.ChildNodes.Count; i++)
                    {
                        XmlAttributeCollection attributes = node.ChildNodes[i].Attributes;

                        NumberOfModules += Convert.ToInt32(attributes.Item(4).Value);
                        Dachkoordinaten[i] = attributes.Item(6).Value;
                        Modulkoordinaten[i] = attributes.Item(5).Value;
                    }

                    resultsReadIn = true;
                    return true;
                }
                catch (Exception)
                {
                    // A fallback layout is tried after any failure of the first one: it goes two
                    // levels down and reads only the module count from the fourth attribute,
                    // leaving tilt and coordinates as they were.
                    try
                    {
                        XmlDocument document = new XmlDocument();
                        document.XmlResolver = null;
                        document.Load(path);
                        XmlElement el = document.DocumentElement;
                        XmlNode node = el.SelectSingleNode(DataConvertExtensionClass.ConvertToUTF(61383));
                        node = node.SelectSingleNode(DataConvertExtensionClass.ConvertToUTF(61395));
                        NumberOfModules = Convert.ToInt32(node.Attributes.Item(3).Value);
                        return true;
                    }
                    catch (Exception)
                    {
                        // When both layouts fail, the method reports false and the properties keep
                        // the values they had before.
                        return false;
                    }
                }
            }
        }

        public static string GetValidFilenName(string fileName)
        {
            // Removes the fixed pattern first; then every character that is invalid in a file name
            // or path is replaced.
            fileName = Regex.Replace(fileName, DataConvertExtensionClass.ConvertToUTF(61439), (string.Empty));

            // Get any invalid file name chars into a string to be used in a regex expression
            string invalidFileChars = new string(Path.GetInvalidFileNameChars()) + new string(Path.GetInvalidPathChars());

            // Create a new regex expression for matching the invalid file chars
            Regex removeInvalidChars = new Regex(string.Format(DataConvertExtensionClass.ConvertToUTF(61477), Regex.Escape(invalidFileChars)));

            // Replace all invalid characters
            fileName = removeInvalidChars.Replace(fileName, DataConvertExtensionClass.ConvertToUTF(61487));

            // A name that ends up empty gets a fixed fallback, so file names built from it still
            // have a prefix.
            if (fileName.Equals(string.Empty))
            {
                fileName = DataConvertExtensionClass.ConvertToUTF(61493);
            }
            return fileName;
        }



        #region SubDirectories


        static string GetModulflaecheSubDirPath(Guid modulflaecheId)
        {
            // The folder is named with the Guid's default string form, 36 characters with hyphens,
            // so it does not change when the area is renamed.
            return Path.Combine(ProgramConfiguration.ConfigInfo.PhotoplanDir, modulflaecheId.ToString());
        }
        #endregion
    }
}
