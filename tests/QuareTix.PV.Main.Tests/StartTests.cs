/*
 * Runs the program's real entry point in a throwaway application domain whose base is a temporary
 * copy of the built exe's folder, then reports what the program showed. Start copies the folder,
 * adds the runner assembly, may delete one file, and hands the exe path to a StartRunner created
 * inside the new domain. The runner's STA thread invokes Main while an Application.Idle handler
 * records and closes every visible window. The recorded StartRun is serialized back to the test
 * domain before the domain is unloaded and the copy is deleted. The database test instead calls
 * the start's user-database step directly in the test domain.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using Xunit;

namespace QuareTix.PV.Main.Tests
{
    /// <summary>
    /// The program's start (Main) in an application domain based in a copy of the exe's folder, as when the exe is
    /// started from there. Windows are recorded and closed from Application.Idle: the modal dialogs (licence
    /// registration, messages) and at last the main window. Run under xvfb-run -a.
    /// </summary>
    [Collection("ProgramState")]
    public class StartTests
    {
        /// <summary>
        /// The exe's folder comes from an assembly metadata attribute with the key MainExeDir;
        /// First throws if the attribute is not there.
        /// </summary>
        private static string ExeDir => typeof(StartTests).Assembly.GetCustomAttributes<AssemblyMetadataAttribute>()
            .First(a => a.Key == "MainExeDir").Value;

        private static StartRun Start(string leaveOut)
        {
            // Each start gets its own folder, so a run cannot see files that another run changed
            // or deleted.
            var dir = Path.Combine(Path.GetTempPath(), "qtpv-start-" + Guid.NewGuid().ToString("N"));
            foreach (var file in Directory.GetFiles(ExeDir, "*", SearchOption.AllDirectories))
            {
                // This is the file's path relative to the exe folder, with the leading separator
                // trimmed. Without the trim, Path.Combine would treat the rest as rooted and drop
                // dir. For example, ExeDir + "/images/Titelbild.bmp" becomes
                // dir/images/Titelbild.bmp.
                var target = Path.Combine(dir, file.Substring(ExeDir.Length).TrimStart('/', '\\'));
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(file, target);
            }
            // The runner is loaded from the exe's folder too, so that the program's assembly is the one there.
            var runnerDll = Path.Combine(dir, Path.GetFileName(typeof(StartRunner).Assembly.Location));
            File.Copy(typeof(StartRunner).Assembly.Location, runnerDll, true);
            // leaveOut is a path relative to the copy; deleting it lets a test see how the start
            // reacts when that file is missing.
            if (leaveOut != null)
            {
                File.Delete(Path.Combine(dir, leaveOut));
            }

            // ApplicationBase makes the copy the probing folder, so the program and its
            // dependencies load from there. Turning shadow copying off keeps assembly locations
            // inside the copy, and the exe's own config file becomes the domain's configuration.
            var domain = AppDomain.CreateDomain("start", null, new AppDomainSetup
            {
                ApplicationBase = dir,
                ShadowCopyFiles = "false",
                ConfigurationFile = Path.Combine(dir, "QuareTixPV.exe.config")
            });
            try
            {
                // StartRunner derives from MarshalByRefObject, so this is a proxy and Run executes
                // inside the new domain. Its StartRun result is Serializable and comes back as a
                // copy.
                var runner = (StartRunner)domain.CreateInstanceFromAndUnwrap(runnerDll, typeof(StartRunner).FullName);
                return runner.Run(Path.Combine(dir, "QuareTixPV.exe"));
            }
            finally
            {
                // Unloading first releases the files the domain loaded, so the folder can then be
                // deleted. An IOException while deleting is ignored, so cleanup does not replace
                // the test's own outcome.
                AppDomain.Unload(domain);
                try { Directory.Delete(dir, true); } catch (IOException) { }
            }
        }

        [Fact(Skip = "Stopped by hidden strings (README, What stays out): ModelClass.NewProject loads the template's default module, "
            + "and DBEntitySerializer.Products_PVModuleToXML throws reading Company.LocalizedCompanyNames, whose EF relationship name is a placeholder.")]
        public void StartShowsTheMainWindowAfterTheRefusedLicence()
        {
            var run = Start(null);

            var windows = string.Join(Environment.NewLine, run.Windows);
            // Error is set when Main throws or runs past the time limit. Passing it as the message
            // shows its text when the assertion fails.
            Assert.True(run.Error == null, run.Error);
            Assert.True(run.Windows.Any(w => w.StartsWith("QuareTix.Lib.Forms.FormReg")), windows);
            Assert.Contains(run.Windows, w => w.StartsWith("QuareTix.PV.Main.GUI.FormMain"));
            Assert.Contains("UcBtnPanel", run.MainWindowControls);
            Assert.Contains("StatusPanel", run.MainWindowControls);
            Assert.Contains("UcErrorBar", run.MainWindowControls);
            Assert.Equal(0, run.ExitCode);
        }

        [Fact]
        public void MissingSystemFileIsReportedAndTheStartEnds()
        {
            // With Titelbild.bmp removed, the start is expected to name the file in a window and
            // return exit code 1 without showing the main form.
            var run = Start(Path.Combine("images", "Titelbild.bmp"));

            Assert.True(run.Error == null, run.Error);
            Assert.True(run.Windows.Any(w => w.Contains("Titelbild.bmp")), string.Join(Environment.NewLine, run.Windows));
            Assert.DoesNotContain(run.Windows, w => w.StartsWith("QuareTix.PV.Main.GUI.FormMain"));
            Assert.Equal(1, run.ExitCode);
        }

        /// <summary>
        /// The start's check of an outdated user database whose backup can't be written: a folder has the backup's
        /// name (Mono copies into a folder, so that holds a folder of the database's name as well).
        /// </summary>
        [Fact]
        public void OutdatedUserDatabaseThatCannotBeBackedUpIsKept()
        {
            var dir = Path.Combine(Path.GetTempPath(), "qtpv-db-" + Guid.NewGuid().ToString("N"));
            // The backup's path is taken by a folder that itself holds a folder named like the
            // database, so copying to the backup fails on either runtime.
            Directory.CreateDirectory(Path.Combine(dir, "user.pvsdat.backup", "user.pvsdat"));
            File.WriteAllText(Path.Combine(dir, "user.pvsdat"), "user data");
            ConfigInfo.DbConfigPath = Path.Combine(dir, "shipped.pvsdat");
            File.WriteAllText(ConfigInfo.DbConfigPath, "shipped");
            // A Windows Forms timer ticks only while a message loop runs, which the modal messages
            // shown by UserDatabase provide. Each tick closes every open form, so the call cannot
            // block waiting for input.
            using (var timer = new System.Windows.Forms.Timer { Interval = 200 })
            {
                timer.Tick += (s, e) => Application.OpenForms.Cast<Form>().ToList().ForEach(f => f.Close());
                timer.Start();
                new ConfigController().UserDatabase(dir, dir, "user.pvsdat");
            }

            // The user file still holds its original text, so the failed backup left the outdated
            // database in place.
            Assert.Equal("user data", File.ReadAllText(Path.Combine(dir, "user.pvsdat")));
            Directory.Delete(dir, true);
        }
    }

    /// <summary>
    /// This object crosses the domain boundary by value, so every field must stay serializable.
    /// ExitCode stays -1 when Main never returned.
    /// </summary>
    [Serializable]
    public class StartRun
    {
        public List<string> Windows = new List<string>();
        public List<string> MainWindowControls = new List<string>();
        public int ExitCode = -1;
        public string Error;
    }

    /// <summary>Runs Main on an STA thread of its application domain and closes each window it shows.</summary>
    public class StartRunner : MarshalByRefObject
    {
        public StartRun Run(string exe)
        {
            var run = new StartRun();
            var thread = new Thread(() =>
            {
                // Idle is raised per thread, so the handler is attached on the thread that runs
                // Main. It fires whenever that thread's message loop, or a modal dialog's loop,
                // goes idle.
                Application.Idle += (s, e) => CloseShownWindows(run);
                try
                {
                    // Main is invoked with no arguments and its return value is cast to int, so
                    // Main must take no parameters and return int.
                    run.ExitCode = (int)Assembly.LoadFrom(exe).EntryPoint.Invoke(null, null);
                }
                catch (TargetInvocationException ex)
                {
                    // Reflection wraps whatever Main throws. The inner exception is kept as text,
                    // so StartRun holds only strings and numbers.
                    run.Error = ex.InnerException.ToString();
                }
            });
            // Windows Forms needs a single-threaded apartment for its windows and dialogs.
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            // After three minutes the run is reported as not ending; the thread itself is not
            // stopped here.
            if (!thread.Join(TimeSpan.FromMinutes(3)))
            {
                run.Error = "Main did not end";
            }
            return run;
        }

        private static void CloseShownWindows(StartRun run)
        {
            // ToList takes a snapshot, because closing a form removes it from OpenForms during the
            // loop.
            foreach (var form in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList())
            {
                // Each entry starts with the form type's full name, which the tests match with
                // StartsWith. It is followed by the caption, the control texts and the string
                // fields.
                run.Windows.Add(form.GetType().FullName + ": " + form.Text + " " + string.Join(" ", Texts(form).Concat(Fields(form))));
                if (form.GetType().Name == "FormMain")
                {
                    // For the main window, the type names of all nested controls are also kept;
                    // the tests look for names such as UcBtnPanel in this list.
                    run.MainWindowControls.AddRange(All(form).Select(c => c.GetType().Name));
                }
                form.Close();
            }
        }

        /// <summary>Texts a window keeps in its own fields (a message box draws its message).</summary>
        private static IEnumerable<string> Fields(Form form) =>
            form.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly)
                .Where(f => f.FieldType == typeof(string)).Select(f => (string)f.GetValue(form)).Where(t => !string.IsNullOrEmpty(t));

        /// <summary>
        /// Walks the whole control tree depth-first, yielding each control before its children.
        /// </summary>
        private static IEnumerable<Control> All(Control parent) =>
            parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));

        /// <summary>
        /// Controls deriving from TextBoxBase are skipped; only the non-empty texts of the other
        /// controls count.
        /// </summary>
        private static IEnumerable<string> Texts(Control parent) =>
            All(parent).Where(c => !(c is TextBoxBase)).Select(c => c.Text).Where(t => !string.IsNullOrEmpty(t));
    }
}
