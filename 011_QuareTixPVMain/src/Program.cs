using System;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.UnitConversion.Internal;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Units;

namespace QuareTix.PV.Main
{
    /// <summary>
    /// Start of the program: settings and paths, ini, units, language, databases and licence here;
    /// first project, main window with its panels and first page, and the message loop in
    /// Program.MainWindow.cs; clean-up of the temp folders at the end.
    /// </summary>
    internal static partial class Program
    {
        [STAThread]
        private static int Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            var config = new ConfigController();
            config.SetProgramValues();
            config.SetConfigValues();
            if (!config.CheckAllDocumentsExists())
            {
                return 1;
            }

            // The regional template can be read only after the ini has loaded.
            if (!IniObj.Instance.ProjectNew.IsInitialised)
            {
                IniObj.Instance.ProjectNew.InitialiseRegionalTemplateSettingByCulture();
            }
            config.SetDefaultTemplatePath();

            UnitConvert.Repository = new UnitConverterRepository(ConfigInfo.UnitConverterData);
            UnitSystems.CurrentSystemId = IniObj.Instance.UserUnitSystem;

            // The language must be set before the first window applies its resources.
            new LanguageList(FeatureSettings.Inst, IniObj.Instance);

            // Products of a former 3.1 database once into the user database (the ini records it).
            new PVDBViewLoader().ConvertDb31To35();
            DbInitializer.GetInstance().InitializeDB();

            new KsViewLoader(ProgramInfo.DomainPv).ShowRegDlg();

            RunMainWindow();

            config.CleanUp();
            return 0;
        }

        /// <summary>First project, main window and message loop (Program.MainWindow.cs).</summary>
        static partial void RunMainWindow();
    }
}
