/*
 * A command-line tool that runs administrative actions against a database file. Main parses the
 * arguments into Options, Run carries out the chosen action, and the process exit code reports the
 * outcome. CheckMainOptions picks the action from the options that are filled in. The migrate flag
 * is handled apart from that action, so migration can run alone or before another action. Each
 * action goes through one NHibernateSessionFactory built from the database file and password.
 */
using System;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using QuareTix.Database.Conversion;
using QuareTix.Database.Helper;
using QuareTix.Database.ImportExport;
using CommandLine;
using CommandLine.Text;

namespace QuareTix.Database
{
    /// <summary>
    /// Holds the command-line values; the parser writes into the public fields that carry Option
    /// attributes.
    /// </summary>
    public class Options
    {
        /// <summary>
        /// Built once from the executing assembly's name and version, and shown as the heading of
        /// the help screen.
        /// </summary>
        private static readonly HeadingInfo headingInfo = new HeadingInfo(Assembly.GetExecutingAssembly().GetName().Name, Assembly.GetExecutingAssembly().GetName().Version.ToString());

        /// <summary>
        /// Unset file options start as empty strings, so CheckMainOptions can treat "not given" and
        /// "given empty" the same way with IsNullOrEmpty.
        /// </summary>
        public Options()
        {
            DatabaseFile = String.Empty;
            Password = DefaultPassword;
            ExportFile = String.Empty;
            ImportFile = String.Empty;
            ReplacementDatabaseFile = String.Empty;
            DatabaseUpdateFile = String.Empty;
        }

        /// <summary>
        /// Assigned in the constructor before parsing, so it is used only when -p is not given.
        /// </summary>
        private static string 
            DefaultPassword
        {
            get { return "dP8f4vD52hf7+oP"; }
        }

        /// <summary>
        /// Relies on the library converting HelpText to string for the return value.
        /// </summary>
        [HelpOption("?", "help", HelpText = "Display this help screen\r\n")]
        public string GetUsage()
        {
            HelpText helpText = new HelpText(headingInfo);
            helpText.Copyright = new CopyrightInfo("PELMETRA", 2010);
            helpText.AddPreOptionsLine("");
            helpText.AddPreOptionsLine("Use one of the following options: -e, -i, -r, -u, -m, -s, --reset-most-recent-update\r\n");
            helpText.AddPreOptionsLine("");
            helpText.AddOptions(this);
            return helpText;
        }

        [Option("d", "database-file", Required=true, HelpText = "Database file\r\n")]
        public String DatabaseFile;

        [Option("p", "password", HelpText = "Database passwort\r\n")]
        public String Password;

        [Option("e", "export-to", HelpText = "Export file for user defined components\r\n")]
        public String ExportFile;

        [Option("i", "import-from", HelpText = "Import file for user defined components\r\n")]
        public String ImportFile;

        [Option("r", "replacement-database", HelpText = "Replace database from option -d with the given here\r\n")]
        public String ReplacementDatabaseFile;

        [Option("u", "update-from", HelpText = "Update database with database update file\r\n")]
        public String DatabaseUpdateFile;

        [Option("m", "migrate", HelpText = "Run database migration\r\n")]
        public Boolean MigrateDatabase;

        [Option("s", "show-database-version", HelpText = "Show database version\r\n")]
        public Boolean ShowDatabaseVersion;

        /// <summary>
        /// This is a string rather than a flag. Any non-empty value selects the reset action, and
        /// the value itself is passed on to ResetDatabaseMostRecentUpdateDate.
        /// </summary>
        [Option(null, "reset-most-recent-update", HelpText = "Reset most recent product update date\r\n")]
        public string ResetMostRecentUpdateDate;
    }

    public static class DatabaseAdmin
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void Main(string[] args)
        {
            // Starts at 1, so the process exits with 1 after a parse failure or an exception; only
            // a true result from Run changes it to 0.
            int returnCode = 1;

            try
            {
                Options options = ParseParameters(args, Console.Error);

                if (options != null)
                {
                    returnCode = Run(options, Console.Out) ? 0 : 1;
                }
                else
                {
                    // Wrong parameters, error messages should be sent by CommandLineParser
                    returnCode = 1;
                }
            }
            catch (Exception ex)
            {
                // The exception goes to standard output, and returnCode keeps its failure value of
                // 1.
                Console.WriteLine("Fatal, uncatched exception occured." + ex);
            }
            finally
            {
                // Runs on every path, so the process always exits here with returnCode.
                Environment.Exit(returnCode);
            }
        }


        /// <summary>
        /// Parses the program parameters (command line)
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Options ParseParameters(String[] args, TextWriter stdError)
        {
            Options options = new Options();

            CommandLineParser ops = new CommandLineParser();

            // If parsing fails, the method returns null and Main turns that into exit code 1.
            if (!ops.ParseArguments(args, options, stdError))
            {
                return null;
            }

            return options;
        }

        /// <summary>
        /// Runs the depending on the program parameters (command line).
        /// </summary>
        /// <param name="options"></param>
        /// <param name="stdOut"></param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Boolean Run(Options options, TextWriter stdOut)
        {
            DatabaseAdminAction action = DatabaseAdminAction.Undefined;
            // Returns an empty message on success and sets action through the ref parameter.
            string errorMessage = CheckMainOptions(options, ref action);

            if (!string.IsNullOrEmpty(errorMessage))
            {
                stdOut.WriteLine(String.Format("Invalid parameters: {0}", errorMessage));
                // This is the only false result. Failures inside the actions surface as
                // exceptions, which Main catches.
                return false;
            }

            // Migration runs before the session factory is created and before the chosen action,
            // so that action works on the migrated database.
            if (options.MigrateDatabase)
            {
                DatabaseSchemaConverter.MigrateDatabase(MiscDatabaseFunctions.BuildSqlCeConnectionString(options.DatabaseFile, options.Password), stdOut);
            }

            NHibernateSessionFactory sessionFactory = new NHibernateSessionFactory(options.DatabaseFile, options.Password);

            switch (action)
            {
                // Reached when -m is the only main option, because migration counts as a main
                // option but sets no action.
                case DatabaseAdminAction.Undefined:
                    {
                        break;
                    }
                case DatabaseAdminAction.Import:
                    {
                        Marshaller.ImportUserData(options.ImportFile, sessionFactory);
                        break;
                    }
                case DatabaseAdminAction.Export:
                    {
                        Marshaller.ExportUserdefiniedProducts(options.ExportFile, sessionFactory, false);
                        break;
                    }
                case DatabaseAdminAction.ReplaceUserDatabase:
                    {
                        // Export, file copy and re-import happen in this order. The user-defined
                        // products are saved before the copy overwrites the database file, then
                        // imported into the new file through the same session factory.
                        String tmpDatabase = BuildTempFileName();
                        Marshaller.ExportUserdefiniedProducts(tmpDatabase, sessionFactory, true);
                        ReplaceCurrentDatabase(options.ReplacementDatabaseFile, options.DatabaseFile);
                        Marshaller.ImportUserData(tmpDatabase, sessionFactory);
                        break;
                    }
                case DatabaseAdminAction.RunDatabaseUpdate:
                    {
                        Updater.UpdateDatabase(sessionFactory, options.DatabaseUpdateFile);
                        break;
                    }
                case DatabaseAdminAction.ShowDatabaseVersion:
                    {
                        DatabaseInfo databaseInfo = new DatabaseInfo(sessionFactory.GetConnectionString());
                        stdOut.WriteLine(String.Format("Database: {0}\r\nSchema version: {1}\r\nMost recent product date: {2}\r\n", options.DatabaseFile, databaseInfo.SchemaVersion, databaseInfo.MostRecentProductDate));
                        break;
                    }
                case DatabaseAdminAction.ResetMostRecentUpdateDate:
                    {
                        MiscDatabaseFunctions.ResetDatabaseMostRecentUpdateDate(sessionFactory.GetConnectionString(), options.ResetMostRecentUpdateDate);
                        break;
                    }
            }

            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static String CheckMainOptions (Options options, ref DatabaseAdminAction action)
        {
            // The count is only compared with zero. If several main options are given, all are
            // accepted, and action ends as the last match in the order checked below. For example,
            // -i plus -s gives ShowDatabaseVersion.
            int count = 0;

            if (!String.IsNullOrEmpty(options.ImportFile))
            {
                count++;
                action = DatabaseAdminAction.Import;
            }

            if (!String.IsNullOrEmpty(options.ExportFile))
            {
                count++;
                action = DatabaseAdminAction.Export;
            }

            if (!String.IsNullOrEmpty(options.ReplacementDatabaseFile))
            {
                count++;
                action = DatabaseAdminAction.ReplaceUserDatabase;
            }

            if (!String.IsNullOrEmpty(options.DatabaseUpdateFile))
            {
                count++;
                action = DatabaseAdminAction.RunDatabaseUpdate;
            }

            if (options.ShowDatabaseVersion)
            {
                count++;
                action = DatabaseAdminAction.ShowDatabaseVersion;
            }

            if (!String.IsNullOrEmpty(options.ResetMostRecentUpdateDate))
            {
                count++;
                action = DatabaseAdminAction.ResetMostRecentUpdateDate;
            }

            // Counts toward the "at least one option" rule without changing action, because Run
            // handles migration on its own.
            if (options.MigrateDatabase)
            {
                count++;
            }

            string message = String.Empty;

            if (count == 0)
                message = "No main option specified. Use one of the main options (-e, -i, ...)";

            return message;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static String BuildTempFileName()
        {
            // The timestamp has one-second resolution, so two runs within the same second get the
            // same name. The result has the form "<yyyyMMdd_HHmmss>_DatabaseAdmin_tmp.fdb" inside
            // the user's temp folder.
            String dateTimeString = DateTime.Now.ToString("yyyyMMdd_HHmmss");
            return Path.Combine(Path.GetTempPath(), String.Format("{0}_DatabaseAdmin_{1}", dateTimeString, "tmp.fdb"));
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ReplaceCurrentDatabase(String newDatabase, String targetDatabase)
        {
            // Both files must exist, so the method never creates a new target file; a missing file
            // throws before anything is overwritten.
            if (!File.Exists(newDatabase))
                throw new Exception(String.Format("New database specified does not exist: [{0}]", newDatabase));

            if (!File.Exists(targetDatabase))
                throw new Exception(String.Format("Target database specified does not exist: [{0}]", targetDatabase));

            // The third argument allows overwriting, which replaces the existing target file's
            // contents with the new database.
            File.Copy(newDatabase, targetDatabase, true);
        }
    }
}
