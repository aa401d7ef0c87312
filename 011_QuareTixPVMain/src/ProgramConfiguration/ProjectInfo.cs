/*
 * Holds only constant names, with no paths and no logic. Because they are const, each value is
 * compiled into the code that uses it, so a changed name takes effect only where that code is
 * rebuilt.
 */
namespace QuareTix.PV.Main.ProgramConfiguration
{
    /// <summary>
    /// Names of the program's folders and files (PH_*: file names inside the install, user, temp and
    /// 3D exchange folders), combined into full paths by ConfigController.
    /// </summary>
    public static class ProjectInfo
    {
        /// <summary>Folder below CommonAppData/QuareTix that holds the per-product data folders.</summary>
        public const string ProjectInstData = "PV";

        public const string PH_Userpvsdat = "PVSol50.pvsdat";
        public const string PH_PVSol50dbdat = "PVSol50.dbdat";
        public const string PH_ConsumptionDat = "Consumption.sdf";
        /// <summary>
        /// Has the same value as PH_ConsumptionDat, so the two files can only be told apart by the
        /// folder each is combined with. Changing one constant leaves the other as it is.
        /// </summary>
        public const string PH_UserConsumptionDat = "Consumption.sdf";
        public const string PH_DB_Consumption = "Consumption";
        public const string PH_BackupDatabase = ".backup";

        public const string PH_Temp = "Temp";
        public const string PH_DefaultProject = "project.xml";
        public const string PH_OffGridSettings = "offgrid.xml";
        /// <summary>
        /// FileEndingsPV.DataPath takes this value, so renaming it also changes which project names
        /// the main window keeps out of its title.
        /// </summary>
        public const string PH_UserStandardValues = "default.project";
        public const string PH_Reports = "report.lst";
        /// <summary>
        /// Differs from InternalParam.RoofName, which is roof2d.xml, so the two names lead to
        /// different files.
        /// </summary>
        public const string RoofPathFileName = "roof.xml";

        public const string PH_Modul_Verschaltung = "Modul_Verschaltung.xml";
        public const string PH_Visu3DImportModulflaechen = "ImportModulflaechen.xml";
        public const string PH_Visu3DProjDaten = "ProjDaten.xml";
        public const string PH_Visu3DKabelDaten = "KabelDaten.xml";
        public const string PH_Visu3DGeometrischeDaten = "GeometrischeDaten.xml";
        public const string PH_Visu3DMoSysDat = "MoSys.dat";
        public const string PH_Visu3DTempDat = "TempModul.dat";
        public const string PH_Visu3DTextfile = "Horizont.txt";
        public const string PH_Visu3DAbschatteData = "AbschGradeDir.dat";
        public const string PH_Visu3DAbschatteDiffData = "AbschGradeDiff.dat";
        public const string PH_Visu3DModulList = "ModulList.xml";
    }
}
