using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.UnitConversion.Internal;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Units;
using QuareTix.PV.Contracts;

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

        /// <summary>The plain model with its first module area holding 12 test modules of a maker, wired to a test inverter of a maker with one MPP tracker.</summary>
        public static ModelClass ModelWithWiredModuleArea()
        {
            ModelClass m = Model();
            m.PVModule.SelectedIdx = 0;
            ModuleArea area = m.PVModule.ModulfeldSelected;
            area.Modul = new Products_PVModule { ID = Guid.NewGuid(), Name = "Test module", OpenCircuitVoltage = 40, MPP_Voltage = 32, MPP_Current = 7.8,
                ShortCircuitCurrent = 8.3, VoltageCoefficient = -130, MaxSysVoltage = 1000, SpecifiedOutputPower = 250, Company = new Company { Name = "Module maker" } };
            area.ModulanzahlDirekteEingabe.Value = 12;
            var inverter = new Products_PVInvGridConn { ID = Guid.NewGuid(), Name = "Test inverter", MaxInputVoltageDC = 600, AC_PowerRating = 4.6, NumberOfPhases = 3, WithTransformer = false, DC_InputCount = 2, Company = new Company { Name = "Inverter maker" } };
            inverter.InvMPP.Add(new InvMPP { ID = Guid.NewGuid(), Postion = 0, MaxCurrentPerMPP_Tracker = 30, MaxPowerPerMPP_Tracker = 10, U_MPP_Min = 100, U_MPP_Max = 1000 });
            m.InverterData.Verschaltungen[0][0].Inverter = new QuareTix.PV.Main.Inverter.InverterWrapper(
                inverter, new QuareTix.PV.Main.Inverter.ParallelEintrag { new QuareTix.PV.Main.Inverter.Gruppe { 0 } });
            return m;
        }

        /// <summary>The status panel's summaries of the pages (TiefeSeitenanzeige, internal), as the program gives them to its StatusPanel.</summary>
        public static IStatusReporter StatusReporter()
        {
            return (IStatusReporter)Activator.CreateInstance(typeof(ModelClass).Assembly.GetType("QuareTix.PV.Main.WorkflowManager.TiefeSeitenanzeige"), true);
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
