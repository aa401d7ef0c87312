using System;
using System.IO;
using System.Xml.Linq;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Updater;
using Xunit;

namespace QuareTix.PV.Main.Tests
{
    /// <summary>Update check against the loopback stand-in update host, named in host.xml as the program reads it.</summary>
    [Collection("ProgramState")]
    public class UpdateCheckTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "qtpv-update-" + Guid.NewGuid().ToString("N"));
        private readonly UpdateServer.UpdateServer _server =
            new UpdateServer.UpdateServer(0, "5.1.0", "3.5", new DateTime(2026, 1, 1), null);

        public UpdateCheckTests()
        {
            Directory.CreateDirectory(_dir);
            ConfigInfo.StartUpDir = _dir;
            ConfigInfo.UserDir = _dir;
            WriteHost(_server.Host);
        }

        private void WriteHost(string host)
        {
            new XElement("update", new XElement("data", new XElement("host", host))).Save(Path.Combine(_dir, "host.xml"));
        }

        private UpdateInfo Ask(string version)
        {
            var updater = new UpdaterWithWebClient
            {
                ProgamURL_ID = "QuareTixPV",
                ProgramVersion = version,
                DatabaseVersion = "3.5",
                DatabaseDate = new DateTime(2026, 1, 1),
                TempDir = _dir,
                Language = "DE"
            };
            return updater.ReadWebFileDelphiKs();
        }

        [Fact]
        public void TheProgramsOwnReleaseIsUpToDate()
        {
            new ConfigController().SetProgramValues();
            _server.Release = ProgramInfo.Major + "." + ProgramInfo.Minor;

            var info = Ask(ProgramInfo.ProgrammVersion);

            Assert.True(info.Success);
            Assert.Equal(UpdateResult.UD_DATABASE_IS_UPTODATE, info.Result);
            Assert.False(info.NewReleaseAvailable);
            Assert.False(info.NewDatabaseAvailable);
        }

        [Fact]
        public void OlderReleaseGetsTheNewOneToInstall()
        {
            var info = Ask("5.0.2");

            Assert.True(info.Success);
            Assert.Equal(UpdateResult.UD_INSTALL, info.Result);
            Assert.True(info.NewReleaseAvailable);
            Assert.Equal(_server.Host + "/downloads/setup.exe", info.ReleaseDownloadUrl);
        }

        [Fact]
        public void UnreachableHostIsReportedAsNoConnection()
        {
            var port = _server.Port;
            _server.Dispose();
            WriteHost("http://127.0.0.1:" + port);

            var info = Ask("5.0.2");

            Assert.False(info.Success);
            Assert.Equal(UpdateResult.UD_NoInternetConnection, info.Result);
        }

        public void Dispose()
        {
            _server.Dispose();
            try { Directory.Delete(_dir, true); } catch (IOException) { }
        }
    }
}
