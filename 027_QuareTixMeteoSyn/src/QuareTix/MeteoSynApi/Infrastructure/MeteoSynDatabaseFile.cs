using System;
using System.Data.SqlServerCe;
using System.IO;
using QuareTix.MeteoSyn;

namespace QuareTix.MeteoSynApi.Infrastructure
{
    /// <summary>
    /// The default folder of the location database and its creation from MeteoSynSchema.sql when the file is absent.
    /// </summary>
    internal static class MeteoSynDatabaseFile
    {
        public const string FileName = "MeteoSyn.sdf";

        /// <summary>INI [MeteoSyn] path, else &lt;CommonAppData&gt;\Gardazo DalreRel\MeteoSyn.</summary>
        public static string DefaultDirectory()
        {
            var dir = ConfigurationHelper.GetMeteoPath("MeteoSyn");
            return string.IsNullOrEmpty(dir) ? Path.Combine(ConfigurationHelper.GetGardazoPath(), "MeteoSyn") : dir;
        }

        /// <summary>Creates the folder and an empty location database in it unless the file exists; returns the folder.</summary>
        public static string EnsureCreated(string dir)
        {
            var file = Path.Combine(dir, FileName);
            if (File.Exists(file))
                return dir;
            Directory.CreateDirectory(dir);
            var connectionString = string.Format("Data Source={0}", file);
            using (var engine = new SqlCeEngine(connectionString))
                engine.CreateDatabase();
            string schema;
            using (var stream = typeof(MeteoSynDatabaseFile).Assembly.GetManifestResourceStream("QuareTix.MeteoSynApi.MeteoSynSchema.sql"))
            using (var reader = new StreamReader(stream))
                schema = reader.ReadToEnd();
            using (var connection = new SqlCeConnection(connectionString))
            {
                connection.Open();
                foreach (var statement in schema.Split(new[] { ";\n", ";\r\n" }, StringSplitOptions.RemoveEmptyEntries))
                {
                    var sql = statement.Trim();
                    while (sql.StartsWith("--"))
                        sql = sql.Substring(sql.IndexOf('\n') + 1).Trim();
                    if (sql.Length == 0)
                        continue;
                    using (var cmd = new SqlCeCommand(sql.TrimEnd(';'), connection))
                        cmd.ExecuteNonQuery();
                }
            }
            return dir;
        }
    }
}
