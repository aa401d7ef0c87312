/*
 * Builds one NHibernate session factory for a password-protected SQL CE database file, but only on
 * the first OpenSession or CleanupCaches call. Before the factory is built, the database's highest
 * recorded schema version must equal DatabaseSchemaConverter's current version. Otherwise creation
 * throws and no factory is stored. Cleanup evicts the caches, closes the factory and clears the
 * field, so the next call builds a new factory and runs the version check again.
 */
using System;
using System.Data.SqlServerCe;
using System.Reflection;
using QuareTix.Database.Conversion;
using NHibernate;
using NHibernate.Cfg;

namespace QuareTix.Database.Helper
{
	public class NHibernateSessionFactory
	{
		#region Constants
		private const string ConfigurationFile = "Config.tsoldb.cfg.xml";
		private const String ConfigKeyConnectionString = "connection.connection_string";
		#endregion

		#region Fields
		/// <summary>
		/// Null until first use and again after Cleanup; GetSessionFactory fills it.
		/// </summary>
		private ISessionFactory _sessionFactory;
		/// <summary>
		/// connection string for sql ce db
		/// </summary>
		private readonly string _connectionString;
		#endregion

		/// <summary>
		/// tsol database for sql ce
		/// </summary>
		public NHibernateSessionFactory(string databaseFile, string databasePassword)
		{
			_connectionString = MiscDatabaseFunctions.BuildSqlCeConnectionString(databaseFile, databasePassword);
		}

		public String GetConnectionString()
		{
			return _connectionString;
		}

		private ISessionFactory GetSessionFactory()
		{
			return _sessionFactory 
				?? (_sessionFactory = CreateSessionFactory());
		}

		public ISession OpenSession()
		{
			return GetSessionFactory().OpenSession();
		}

		private void CheckDatabasSchemaVersion()
		{
		    int currentDbVersion;
            using (var connection = new SqlCeConnection(GetConnectionString()))
            {
                connection.Open();
                var cmd = connection.CreateCommand();
                // Only the row with the highest Version counts, so the newest update applied
                // decides the database's version.
                cmd.CommandText = "SELECT top(1) Version FROM DatabaseUpdates ORDER BY Version DESC";
                using (var reader = cmd.ExecuteReader())
                {
                    reader.Read();
                    currentDbVersion = reader.GetInt32(0);
                }
            }

		    // An exact match is required: a database at version 12 fails when 13 is expected, and
		    // so does a database newer than the code.
		    if (currentDbVersion != DatabaseSchemaConverter.CurrentSchemaVersion())
		    {
                throw new Exception(
                    string.Format("Invalid database schema version! Expected: {0}, but DB was {1}", DatabaseSchemaConverter.CurrentSchemaVersion(), currentDbVersion));
		    }
		}

		private ISessionFactory CreateSessionFactory()
		{
            CheckDatabasSchemaVersion();

			var config = new Configuration();

			config.Configure(Assembly.GetAssembly(MethodInfo.GetCurrentMethod().DeclaringType),
				ResourceResolver.GetPathToResource(ConfigurationFile));
			// Set after Configure so the connection string built in the constructor replaces
			// whatever the configuration file holds.
			config.SetProperty(ConfigKeyConnectionString, GetConnectionString());
			config.AddAssembly("QuareTix.Database");

			return config.BuildSessionFactory();
		}

		public void Cleanup()
		{
			CleanupCaches();
			// If no factory existed yet, CleanupCaches has just built one, so there is always a
			// factory to close here.
			_sessionFactory.Close();
			_sessionFactory = null;
		}

		public void CleanupCaches()
		{
			var sessionFactory = GetSessionFactory();
			sessionFactory.EvictQueries();
			foreach (var collectionMetadata in sessionFactory.GetAllCollectionMetadata())
				sessionFactory.EvictCollection(collectionMetadata.Key);
			foreach (var classMetadata in sessionFactory.GetAllClassMetadata())
				sessionFactory.EvictEntity(classMetadata.Key);
		}
	}
}
