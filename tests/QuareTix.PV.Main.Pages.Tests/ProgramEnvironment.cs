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
    /// <summary>The program's environment, prepared once as its Main does, and its plain model (ModelClass.Instance).</summary>
    internal static class ProgramEnvironment
    {
        private static readonly object Gate = new object();
        private static bool started;

        public static ModelClass Model()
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
            // Not ModelClass.NewProject: the template's PV module stops it on the hidden strings
            // (README, What stays out); the tests work on the program's plain model and put in what they need.
            return ModelClass.Instance;
        }

        /// <summary>Closes the windows the call opens whose type name holds typeName (a message box, a dialog), so that it does not wait for a user.</summary>
        public static T WithWindowsClosed<T>(string typeName, Func<T> call)
        {
            // As on the program's UI thread: a background worker's completion comes back to this thread.
            var previous = System.Threading.SynchronizationContext.Current;
            System.Threading.SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            using (var timer = new Timer { Interval = 300 })
            {
                timer.Tick += (sender, e) =>
                {
                    foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name.Contains(typeName)).ToList())
                        form.Close();
                };
                timer.Start();
                try
                {
                    return call();
                }
                finally
                {
                    System.Threading.SynchronizationContext.SetSynchronizationContext(previous);
                }
            }
        }
    }
}
