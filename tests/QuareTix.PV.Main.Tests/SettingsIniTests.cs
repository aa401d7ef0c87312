using System;
using System.IO;
using QuareTix.PV.Main.DB;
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

        /// <summary>A fresh ini in its own folder, as at the first start.</summary>
        public SettingsIniTests()
        {
            Directory.CreateDirectory(_dir);
            ConfigInfo.IniDefaultPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config", "QuareTixPV.ini");
            ConfigInfo.IniPath = Path.Combine(_dir, "QuareTixPV.ini");
            IniObj.SaveIni();
        }

        [Fact]
        public void SavedSettingsAreReadBackFromTheIni()
        {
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

        [Fact]
        public void ResetIniTakesTheSettingsOfTheDefaultsIni()
        {
            // A defaults ini as the program writes one, with the company and the update choice set.
            var ini = IniObj.Instance;
            ini.UserData.Unternehmen = "Sonnenhof GmbH";
            var onceADay = !ini.Update.IsOnceADay;
            ini.Update.IsOnceADay = onceADay;
            ini.Save();
            ConfigInfo.IniDefaultPath = Path.Combine(_dir, "Default.ini");
            File.Copy(ConfigInfo.IniPath, ConfigInfo.IniDefaultPath);

            // As the settings' reset does on closing (DeleteIniFile, then SaveIni): with no user ini
            // the fresh ini is made from the defaults.
            IniObj.Instance.DeleteIniFile();
            IniObj.SaveIni();
            var read = IniObj.Instance;

            Assert.Equal("Sonnenhof GmbH", read.UserData.Unternehmen);
            Assert.Equal(onceADay, read.Update.IsOnceADay);
        }

        [Fact]
        public void FavouritesAreReadBackFromTheIni()
        {
            Guid maker = Guid.NewGuid(), module = Guid.NewGuid();

            // As the product lists and the fast selection do: each change writes the ini.
            var favorites = new Favorites();
            favorites.AddProduct(maker, module);
            favorites.OnlyWithFavoritesPvModule = true;
            favorites.WriteToConfigFile();

            IniObj.SaveIni();
            var read = new Favorites();

            Assert.True(read.IsCompanyInFavorites(maker));
            Assert.True(read.IsProductInFavorites(module));
            Assert.True(read.OnlyWithFavoritesPvModule);
        }

        [Fact]
        public void ChosenLanguageIsReadBackFromTheIni()
        {
            // What the main menu's language item sets (LanguageList.SetLanguage).
            IniObj.Instance.LanguageTag = "pl";
            IniObj.Instance.Save();

            IniObj.SaveIni();
            Assert.Equal("pl", IniObj.Instance.LanguageTag);
        }

        public void Dispose()
        {
            UnitSystems.CurrentSystemId = UnitSystems.Systems[0].ID;
            try { Directory.Delete(_dir, true); } catch (IOException) { }
        }
    }
}
