/*
 * Exercises the web-client updater against a local update server started for each test. The
 * updater finds the server's address in a host.xml written to the temporary startup and user
 * folder. Ask builds an updater with fixed program and database fields and returns what
 * ReadWebFileDelphiKs makes of the server's answer. The server announces release 5.1.0 and
 * database version 3.5, the same database version that Ask sends. A second class checks that a
 * failing database import from the configuration folder ends the progress display and reports the
 * exception's message.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;
using QuareTix.PV.Contracts;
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
        /// <summary>
        /// Port 0 is passed to the server; the tests read the address actually in use from Host and
        /// Port.
        /// </summary>
        private readonly UpdateServer.UpdateServer _server =
            new UpdateServer.UpdateServer(0, "5.1.0", "3.5", new DateTime(2026, 1, 1), null);

        public UpdateCheckTests()
        {
            Directory.CreateDirectory(_dir);
            // Both folders point at the temporary one, so the host.xml written here is the one the
            // checks read.
            ConfigInfo.StartUpDir = _dir;
            ConfigInfo.UserDir = _dir;
            WriteHost(_server.Host);
        }

        private void WriteHost(string host)
        {
            // The address sits at update/data/host in the XML.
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
            // Release is set to the major.minor values that SetProgramValues filled in, so the
            // program's own version matches the server's release.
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
            // 5.0.2 is below the announced 5.1.0, so the answer offers the setup download under
            // the server's host.
            var info = Ask("5.0.2");

            Assert.True(info.Success);
            Assert.Equal(UpdateResult.UD_INSTALL, info.Result);
            Assert.True(info.NewReleaseAvailable);
            Assert.Equal(_server.Host + "/downloads/setup.exe", info.ReleaseDownloadUrl);
        }

        [Fact]
        public void UnreachableHostIsReportedAsNoConnection()
        {
            // The port is read before the server is disposed. host.xml then names that port, where
            // nothing listens any more.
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

    /// <summary>Import of the configuration folder's database (UpdatePresenter.UpdateDBFromConfigDir).</summary>
    public class ConfigDatabaseImportTests
    {
        private sealed class MissingDatabase : IAlsavexDataBase
        {
            public DateTime GetLastUpdateDate() { return DateTime.MinValue; }

            public bool Import(string fileName, bool includeUserDS, AlsavexUpdateEventHandler handler, IDBVersionChecker checker)
            {
                // Stands for a missing database file; this exception's message is what the
                // presenter must pass on.
                throw new FileNotFoundException("Database not found.", fileName);
            }
        }

        private sealed class Progress : IDBUpdateProgress
        {
            public bool IsDialogVisible { get; set; }
            public bool Terminated;
            public void AddUpdateInfos(List<string> list) { }
            public void UpdateTerminated() { Terminated = true; }
            public void _ShowDialog() { IsDialogVisible = true; }
        }

        [Fact]
        public void FailedImportEndsTheProgressAndReportsItsError()
        {
            var messages = new List<string>();
            var progress = new Progress();
            // Messages the presenter reports are collected through the event handler, and the
            // progress object records whether the update was ended.
            var presenter = new UpdatePresenter((s, e) => messages.AddRange(e.Messages), new MissingDatabase(), null, false) { iDBUpdateProgress = progress };

            presenter.UpdateDBFromConfigDir("missing.sdf");

            Assert.True(progress.Terminated);
            Assert.Equal(new[] { "Database not found." }, messages);
        }
    }
}
