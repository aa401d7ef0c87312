namespace QuareTix.PV.Main.ProgramConfiguration
{
    /// <summary>
    /// File endings the main window checks: a project file name ending in the data path marker (the
    /// user default values file, loaded like a project) is not shown in the window title.
    /// </summary>
    public static class FileEndingsPV
    {
        public const string DataPath = ProjectInfo.PH_UserStandardValues;
    }
}
