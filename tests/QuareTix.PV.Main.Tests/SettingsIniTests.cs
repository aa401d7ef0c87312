using System;
using System.IO;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Units;
using Xunit;

namespace QuareTix.PV.Main.Tests
{
    /// <summary>What the settings dialog stores (user data, program options, projects folder, unit system) is written to the ini and read back by a new start.</summary>
    [Collection("ProgramState")]
    public class SettingsIniTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "qtpv-ini-" + Guid.NewGuid().ToString("N"));

        [Fact]
        public void SavedSettingsAreReadBackFromTheIni()
        {
            Directory.CreateDirectory(_dir);
            ConfigInfo.IniDefaultPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config", "QuareTixPV.ini");
            ConfigInfo.IniPath = Path.Combine(_dir, "QuareTixPV.ini");
            IniObj.SaveIni();

            var ini = IniObj.Instance;
            ini.UserData.Unternehmen = "Sonnenhof GmbH";
            ini.UserData.EMail = "info@sonnenhof.example";
            var onceADay = !ini.Update.IsOnceADay;
            ini.Update.IsOnceADay = onceADay;
            ini.Results.SaveHourlySimulationResults = true;
            var unitSystem = UnitSystems.Systems[1].ID;
            UnitSystems.CurrentSystemId = unitSystem;
            ini.Projekte = _dir;
            ini.Save();

            // SaveIni makes a new instance, which reads the defaults and then the saved file.
            IniObj.SaveIni();
            var read = IniObj.Instance;

            Assert.NotSame(ini, read);
            Assert.Equal("Sonnenhof GmbH", read.UserData.Unternehmen);
            Assert.Equal("info@sonnenhof.example", read.UserData.EMail);
            Assert.Equal(onceADay, read.Update.IsOnceADay);
            Assert.True(read.Results.SaveHourlySimulationResults);
            Assert.Equal(unitSystem, read.UserUnitSystem);
            Assert.Equal(_dir, read.Projekte);
        }

        public void Dispose()
        {
            UnitSystems.CurrentSystemId = UnitSystems.Systems[0].ID;
            try { Directory.Delete(_dir, true); } catch (IOException) { }
        }
    }
}
