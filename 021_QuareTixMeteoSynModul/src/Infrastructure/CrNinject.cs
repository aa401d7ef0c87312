using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.MeteoSynModul.Infrastructure;
using Ninject;
using Ninject.Modules;

namespace QuareTix.MeteoSynModul.Infrastructure
{
	/// <summary>
	/// Composition root: builds the Ninject kernel and resolves objects from it. Initialize must
	/// run before Resolve.
	/// </summary>
	public class CrNinject : ICompositionRoot
	{
		/// <summary>
		/// Name of a connection string entry, handed to PetaPoco in place of a literal connection
		/// string.
		/// </summary>
		const string connectionString = "MeteoSyn";
		readonly string _dataDir;
		readonly string _mndPath;
		IKernel _container;
		
		public CrNinject(string dataDir, string mndPath)
		{
			_dataDir = dataDir;
			_mndPath = mndPath;
		}

		public void Initialize()
		{
            // Sets the value that |DataDirectory| in connection strings expands to; it must happen
            // before any database connection is opened.
            AppDomain.CurrentDomain.SetData("DataDirectory", _dataDir);
            LocationDatabase.EnsureCreated(connectionString, _dataDir);

            var settings = new List<NinjectModule>
			                {
				                new DefaultNinjectModule(_mndPath),
								new ClimaImporterNinjectModule(),
				                new DatabaseNinjectModule(connectionString),
				                new ModelViewPresenterNinjectModule()
			                };
			
			_container = new StandardKernel(settings.ToArray());
		}


		public T Resolve<T>()
		{
			return _container.Get<T>();
		}
	}
}
