using QuareTix.Common.Helper;
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using GeoServices;
using QuareTix.Common;
using QuareTix.MeteoSynModul;
using QuareTix.MeteoSynModul.Infrastructure;
using Xunit;

namespace MeteoSynModul.Tests
{
    /// <summary>
    /// The program's composition on a fresh location database in a temp folder: the climate folder in the INI file
    /// (the INI restored afterwards), the geo services on the loopback stand-in, the generator's data folder with only its
    /// marker file (the generator data are not in the repository).
    /// </summary>
    public sealed class ProgramFixture : IDisposable
    {
        private readonly string _iniPath = IniPath();
        private readonly string _iniBackup;

        public ProgramFixture()
        {
            Root = Path.Combine(Path.GetTempPath(), "meteosynmodul-" + Guid.NewGuid().ToString("N"));
            MeteoDir = Path.Combine(Root, "meteo");
            var dataDir = Path.Combine(Root, "data") + Path.DirectorySeparatorChar;
            var mndDir = Path.Combine(Root, "mnd_data");
            Directory.CreateDirectory(MeteoDir);
            Directory.CreateDirectory(dataDir);
            Directory.CreateDirectory(mndDir);
            File.WriteAllBytes(Path.Combine(mndDir, "wvdata.rdm"), new byte[0]);

            _iniBackup = File.Exists(_iniPath) ? File.ReadAllText(_iniPath) : null;
            new IniFileHelper(_iniPath).IniWriteValue("MeteoSyn", "WBV", MeteoDir);

            Server = new GeoServicesServer();
            QuareTix.MeteoSynModul.Properties.Settings.Default["GeoServices"] = Server.GeoServicesUrl;
            QuareTix.MeteoSynModul.Properties.Settings.Default["MapUrl"] = Server.MapUrl;

            // The program's UI language (MeteoSynModul.SetGuiLanguage); it chooses the country-name column.
            CultureInfo.DefaultThreadCurrentUICulture = Thread.CurrentThread.CurrentUICulture = new CultureInfo("de-DE");
            FeatureToggle.SetOn("solargis");
            FeatureToggle.SetOn("try");
            Composition = new CrNinject(dataDir, mndDir + Path.DirectorySeparatorChar);
            Composition.Initialize();
        }

        public string Root { get; }

        public string MeteoDir { get; }

        public GeoServicesServer Server { get; }

        public CrNinject Composition { get; }

        public T Resolve<T>() => Composition.Resolve<T>();

        public string WriteWbv(string folder, string name, string country, double lat, double lon, int from, int to)
        {
            Directory.CreateDirectory(folder);
            var header = new WbvHeader { Name = name, Country = country, Lat = lat, Lon = -lon, TZone = -1, Alt = 40, Tm = 9.6,
                Gm = 1050000, DSource = "DWD", ZeitraumVon = new DateTime(from, 1, 1), ZeitraumBis = new DateTime(to, 12, 31) };
            var file = Path.Combine(folder, name + ".wbv");
            new WBVFileWriter().Write(file, header, new WbvContent());
            return file;
        }

        public void Dispose()
        {
            Server.Dispose();
            if (_iniBackup == null) File.Delete(_iniPath); else File.WriteAllText(_iniPath, _iniBackup);
            Directory.Delete(Root, true);
        }

        /// <summary>The program's INI file (alsavex_config.ini), as the managed INI reader maps it.</summary>
        public static string IniPath()
        {
            var path = ConfigurationHelper.GetAlsavexConfigPath();
            return Path.DirectorySeparatorChar == '/' ? path.Replace('\\', '/') : path;
        }
    }

    [CollectionDefinition("program")]
    public class ProgramCollection : ICollectionFixture<ProgramFixture>
    {
    }
}
