using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.UnitConversion.Internal;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Units;

namespace QuareTix.PV.Main.Pages.Tests
{
    /// <summary>The program's environment, prepared once as its Main does, and a new project per test.</summary>
    internal static class ProgramEnvironment
    {
        private static readonly object Gate = new object();
        private static bool started;

        public static ModelClass NewProject()
        {
            lock (Gate)
            {
                if (!started)
                {
                    var config = new ConfigController();
                    config.SetProgramValues();
                    config.AdaptTempPathes(Path.Combine(Path.GetTempPath(), "PagesTests"));
                    config.SetConfigValues();
                    config.CheckAllDocumentsExists();
                    config.SetDefaultTemplatePath();
                    UnitConvert.Repository = new UnitConverterRepository(ConfigInfo.UnitConverterData);
                    UnitSystems.CurrentSystemId = UnitSystems.Systems[0].ID;
                    DbInitializer.GetInstance().InitializeDB();
                    started = true;
                }
            }
            ModelClass.NewProject();
            return ModelClass.Instance;
        }

        /// <summary>Closes the windows the call opens whose type name holds typeName (a message box, a dialog), so that it does not wait for a user.</summary>
        public static T WithWindowsClosed<T>(string typeName, Func<T> call)
        {
            using (var timer = new Timer { Interval = 300 })
            {
                timer.Tick += (sender, e) =>
                {
                    foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name.Contains(typeName)).ToList())
                        form.Close();
                };
                timer.Start();
                return call();
            }
        }
    }
}
