/*
 * Holds the module's single Castle Windsor container and NHibernate session factory as static
 * state, and wires the services, models, views and import managers into that container. Database
 * setup runs separately on a thread-pool thread. It reads hibernate.cfg.xml from the assembly's
 * folder, points the connection string at the database file or a fallback, and registers an
 * NHibernate unit-of-work factory. Initialize registers the rest, hands the container to
 * Rhino.Commons IoC, and then waits until the background setup has cleared dbConfigPending, so
 * starting ConfigureAndRegisterDatabaseAsync first lets both run side by side. Resolve retries
 * once after re-running Initialize, and Dispose swaps in an empty container that must be set up
 * again.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using QuareTix.Common;

using Castle.Windsor;
using log4net;
using log4net.Core;
using NHibernate;
using NHibernate.Cfg;
using Rhino.Commons;
using Rhino.Commons.NHibernate;
using Component = Castle.MicroKernel.Registration.Component;
using Environment = NHibernate.Cfg.Environment;

namespace QuareTix.MeteoSynModul {

    public static class MeteoIoC
    {
        /// <summary>
        /// Dispose replaces this with a fresh, empty container; until then every registration,
        /// including the unit-of-work factory from the background setup, lives in this one
        /// instance.
        /// </summary>
        private static IWindsorContainer _container = new WindsorContainer();
        /// <summary>
        /// Built on the pool thread by InitializeSessionFactory and disposed by Dispose; it stays
        /// null if setup never ran or failed before building.
        /// </summary>
        private static ISessionFactory _sessionFactory;
        /// <summary>
        /// An empty value means the path is read from ConfigurationHelper; a value set by
        /// SetDatabasePathAndInitialize or by the fallback is kept for later setups.
        /// </summary>
        private static string _dbPath;
        private static ILog _log = LogManager.GetLogger(typeof (MeteoIoC));
        /// <summary>
        /// True from the moment setup is queued until the worker finishes; Initialize polls it and
        /// blocks while it is set.
        /// </summary>
        public static bool dbConfigPending = false;
        /// <summary>
        /// The session factory must exist before it is handed to the unit-of-work factory, and that
        /// factory is registered as a fixed instance, so IUnitOfWorkFactory can only be resolved
        /// after this whole method has run.
        /// </summary>
        private static void ConfigureAndRegisterDatabase()
        {
            var  databaseFactory = new NHibernateUnitOfWorkFactory();

            InitializeSessionFactory();

            databaseFactory.RegisterSessionFactory(_sessionFactory);
            _container.Register(
                Component.For<IUnitOfWorkFactory>().Instance(databaseFactory)
     );

        }
        /// <summary>
        /// Runs the database setup on a pool thread and returns at once. Thread aborts are
        /// swallowed and other exceptions are logged, so a failed setup shows as a missing
        /// IUnitOfWorkFactory later, with its cause in the log.
        /// </summary>
        public static void ConfigureAndRegisterDatabaseAsync()
        {
            // Set before queuing, so an Initialize call made right after cannot read false before
            // the worker has even started.
            dbConfigPending = true;
            ThreadPool.QueueUserWorkItem(b =>
            {
                try
                {
                    ConfigureAndRegisterDatabase();
                }
                catch (ThreadAbortException tae)
                {
                }
                catch (Exception e)
                {
                    _log.Error("database setup failed", e);
                }
                    dbConfigPending = false;
            }
         );
        }
        /// <summary>
        /// Builds the NHibernate session factory from hibernate.cfg.xml in the executing assembly's
        /// folder, replacing its connection string with the database file path.
        /// </summary>
        private static void InitializeSessionFactory() 
        {
            if (string.IsNullOrEmpty(_dbPath))
            {
                _dbPath = ConfigurationHelper.GetDbPath();

            }
           
            var assemblyPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            var configFile = Path.Combine(assemblyPath, "hibernate.cfg.xml");
            _log.Info("configFile:" + configFile);
            Environment.UseReflectionOptimizer = false;
            Configuration configuration = new Configuration(); // Create a instance to the NHibernate Configuration class
                                                               //configure by loading the nhibernate configuration
            configuration.Configure(configFile); // this loads the config from a file named hibernate.cfg.xml
            // If the chosen database file is absent, the fallback path from ConfigurationHelper is
            // taken as is, and an ErrorOccured event whose message is "Fallback:" plus that path
            // tells listeners about the switch.
            if (!File.Exists(_dbPath))
            {
                _dbPath = ConfigurationHelper.GetFallBackDbPath();
                ErrorOccured evnt = new ErrorOccured();
                evnt.Message = string.Format("Fallback:{0}", _dbPath);
                DomainEvents.Raise<ErrorOccured>(evnt);
                _log.Info("Fallback dbPath:" + _dbPath);
            }

            _log.Info("dbPath:" + _dbPath);
            // Any connection string in hibernate.cfg.xml is overwritten here, so for a path
            // C:\data\meteo.db the value becomes "Data Source=C:\data\meteo.db".
            configuration.Properties[NHibernate.Cfg.Environment.ConnectionString]=
            string.Format("Data Source={0}",
                _dbPath);
           
            _sessionFactory = configuration.BuildSessionFactory();
            _log.Info("sessionFactory:" + _sessionFactory);
            if (_sessionFactory == null)
            {
                _log.Error(configuration.CollectionMappings);
                _log.Error(configuration.Interceptor);
            }
        }



        /// <summary>
        /// Resolves from the container, and on any failure re-runs Initialize and tries once more.
        /// A failure inside Initialize is only logged, while an exception from the second attempt
        /// reaches the caller.
        /// </summary>
        public static T Resolve<T>()
        {
            T t;
            try
            {
                t   = _container.Resolve<T>();
                
            }
            catch
            {
                //ok try to reinitialize Container
                try
                {
                    Initialize();
                }
                catch (Exception e)
                {
                    _log.Error("could not reinitialize container:", e);
                }
                t = _container.Resolve<T>();
            }

            return t;

        }
        /// <summary>
        /// Uses the same reinitialize-and-retry as the parameterless overload, passing args to both
        /// attempts, and also logs the first failure.
        /// </summary>
        public static T Resolve<T>(System.Collections.IDictionary args)
        {
            T t;
            try
            {
                t = _container.Resolve<T>(args);

            }
            catch (Exception e)
            {
                _log.Error("could not resolve:", e);
                //ok try to reinitialize Container
                try
                {
                    Initialize();
                }
                catch (Exception ie)
                {
                    _log.Error("could not reinitialize container:", ie);
                }
                t = _container.Resolve<T>(args);
            }
            return t;

        }
        
        public static void Release(object o)
        {
            o = null;
        }

        /// <summary>
        /// Returns the container's result directly, with no reinitialize-and-retry as in Resolve.
        /// </summary>
        public static T[] ResolveAll<T>()
        {
            return _container.ResolveAll<T>();
        }

        
        /// <summary>
        /// Callers that keep this reference across Dispose still hold the old, disposed container,
        /// not the new one.
        /// </summary>
        public static IWindsorContainer GetContainer()
        {
            return _container;
        }

        /// <summary>
        /// Each step has its own try, so a missing session factory is logged and the container is
        /// still reset. Afterwards the container is empty and Rhino.Commons IoC is reset, so
        /// Initialize and the database setup must run again before anything is resolved; _dbPath is
        /// kept.
        /// </summary>
        public static void Dispose()
        {
            try
            {
                _sessionFactory.Dispose();
            }
            catch (Exception e)
            {
                _log.Error("nothing to dispose", e);
            }
            try
            {
                _container.Dispose();
                _container = new WindsorContainer();
                IoC.Reset();
                
            }
            catch (Exception e)
            {
                _log.Error("nothing to dispose", e);
            }
        }

        /// <summary>
        /// The path takes effect only when the database setup next builds the session factory,
        /// because Initialize itself does not open the database. Because it is set here,
        /// InitializeSessionFactory skips GetDbPath, though a missing file still leads to the
        /// fallback.
        /// </summary>
        public static void SetDatabasePathAndInitialize(string path)
        {
            _dbPath = path;
            Initialize();
        }


        /// <summary>
        /// Meant to be called more than once: a second call makes Castle reject the duplicate
        /// names, and the catch turns this into a logged warning.
        /// </summary>
        public static void ImportManagerInit()
        {
            try
            {
                // Each converter gets an explicit name because several implement IClimaConverter.
                // The ServiceOverrides below pick one by that name, and the key names the import
                // manager's dependency to fill: "IClimaConverter" for the WBV manager and
                // "converter" for the others.
                _container.Register(
                    Castle.MicroKernel.Registration.Component.For<IClimaConverter>().
                        ImplementedBy<WbvFileConverter>().Named("wbvFileConverter"),
                    Castle.MicroKernel.Registration.Component.For<IClimaConverter>().
                        ImplementedBy<MeteonormFileConverter>().Named("meteonormFileConverter")
                    );
                // The import managers are bound to the converters registered above.
                _container.Register(
                   Castle.MicroKernel.Registration.Component.For<IImportManager>().ImplementedBy<WbvImportManager>().
                        ServiceOverrides(Castle.MicroKernel.Registration.ServiceOverride.ForKey("IClimaConverter").Eq("wbvFileConverter")),
                    Castle.MicroKernel.Registration.Component.For<IImportManager>().ImplementedBy<MeteonormImportManager>().
                        ServiceOverrides(Castle.MicroKernel.Registration.ServiceOverride.ForKey("converter").Eq("meteonormFileConverter"))
                    );
                // Optional import formats are added only while their feature toggle is on, each as
                // a named converter plus an import manager bound to it by name.
                if (FeatureToggle.IsOn("solargis"))
                {
                    var c =
                       Castle.MicroKernel.Registration.Component.For<IClimaConverter>().
                            ImplementedBy<SolarGisHourlyFileConverter>().Named("solarGisHourlyConverter");
                    var s =
                       Castle.MicroKernel.Registration.Component.For<IImportManager>().ImplementedBy<
                            SolarGisHourlyImportManager>().
                            ServiceOverrides(Castle.MicroKernel.Registration.ServiceOverride.ForKey("converter").Eq(
                                "solarGisHourlyConverter"));
                    _container.Register(c, s);
                }

                if (FeatureToggle.IsOn("interpolation"))
                {
                    _container.Register(
                    Castle.MicroKernel.Registration.Component.For<IClimaConverter>().
                        ImplementedBy<DwdConverter>().Named("dwdConverter"),
                    Castle.MicroKernel.Registration.Component.For<IImportManager>().ImplementedBy<DwdImportManager>().
                        ServiceOverrides(Castle.MicroKernel.Registration.ServiceOverride.ForKey("converter").Eq("dwdConverter"))
                    );
                }
               
               
                // Initialize registers the same LocationImporter just before calling this method,
                // so on that path this registration meets a component already in the container.
                _container.Register(
                    Castle.MicroKernel.Registration.Component.For<ILocationImporter>().ImplementedBy<LocationImporter>()
                );
            }
            catch (Exception ex)
            {
                _log.Warn("importmanager registration failed", ex);
            }

        }
        /// <summary>
        /// Registers models, API services, NHibernate repositories, presenters, views and import
        /// managers, raising ProgressMessage events along the way, then blocks until the background
        /// database setup is done.
        /// </summary>
        public static void Initialize()
        {
            Assembly executingAssembly = Assembly.GetExecutingAssembly();
            
            // model
            _container.Register(
                Castle.MicroKernel.Registration.Component.For<ICitiesModel>().ImplementedBy<CitiesModel>()
            );
            _container.Register(Castle.MicroKernel.Registration.Component.For<WbvLocationModel>());
            _container.Register(Castle.MicroKernel.Registration.Component.For<DWDImporter>());

            DomainEvents.Raise(new ProgressMessage() {Content = Properties.Resources.MeteoIoC_Initialize_Models_initialisiert, Progress = 10});

            // API
            _container.Register(Castle.MicroKernel.Registration.Component.For<LocationPresenterBase>());
            _container.Register(Castle.MicroKernel.Registration.Component.For<IMeteoSynApi>().ImplementedBy<MeteoSynApi>());
            _container.Register(Castle.MicroKernel.Registration.Component.For<IMeteoSynRepository>().ImplementedBy<MeteoSynRepository>());
            
            _container.Register(Castle.MicroKernel.Registration.Component.For<WbvContent>());
            _container.Register(Component.For(typeof(IWBVFileWriter)).ImplementedBy(typeof(WBVFileWriter)));
            _container.Register(Component.For(typeof (IWbvHeader)).ImplementedBy(typeof (WbvHeader)));
            _container.Register(Component.For(typeof(IWbvCreator)).ImplementedBy(typeof(WbvCreator)));
            // Transient, so each resolve builds a new MapApi instead of sharing the single
            // instance Windsor gives by default.
            _container.Register(
                Castle.MicroKernel.Registration.Component.For<IMapApi>().
                    ImplementedBy<MapApi>().LifeStyle.Transient);
            
            DomainEvents.Raise(new ProgressMessage() { Content = Properties.Resources.MeteoIoC_Initialize_Karte_initialisiert, Progress = 20 });

            _container.Register(Castle.MicroKernel.Registration.Component.For<Bounding>());
            _container.Register(Castle.MicroKernel.Registration.Component.For<DbVersion>());
            _container.Register(Castle.MicroKernel.Registration.Component.For<ConfigObj>());
            _container.Register(Castle.MicroKernel.Registration.Component.For<UserSettings>());
            _container.Register(Castle.MicroKernel.Registration.Component.For<Country>());
            _container.Register(Castle.MicroKernel.Registration.Component.For<IniFileHelper>());
            DomainEvents.Raise(new ProgressMessage() { Content = Properties.Resources.MeteoIoC_Initialize_Verbinde_mit_Datenbank, Progress = 80 });

            _container.Register(Castle.MicroKernel.Registration.Component.For<ListOfCountriesWithWeatherFiles>());
            // NHRepository reaches the database through the unit-of-work factory that the
            // background setup registers, so data access through these repositories depends on
            // that setup having finished.
            _container.Register(
                Castle.MicroKernel.Registration.Component.For<IRepository<Bounding>>().
                    ImplementedBy<Rhino.Commons.NHRepository<Bounding>>());
            _container.Register(
                Castle.MicroKernel.Registration.Component.For<IRepository<DbVersion>>().
                    ImplementedBy<Rhino.Commons.NHRepository<DbVersion>>());
            _container.Register(
                Castle.MicroKernel.Registration.Component.For<IRepository<Location>>().
                    ImplementedBy<Rhino.Commons.NHRepository<Location>>());
            _container.Register(
                Castle.MicroKernel.Registration.Component.For<IRepository<Country>>().
                    ImplementedBy<Rhino.Commons.NHRepository<Country>>());
            _container.Register(Castle.MicroKernel.Registration.Component.For<MeteonormHours>());
            _container.Register(Castle.MicroKernel.Registration.Component.For<WebHelper>());

           

            DomainEvents.Raise(new ProgressMessage() { Content = Properties.Resources.MeteoIoC_Initialize_Initialisiere_Logik, Progress = 40});
            // AllTypes.Of with FromAssembly registers every class in this assembly that implements
            // IPresenter; the same pattern follows for monthly import handlers and views.
            _container.Register(
                Castle.MicroKernel.Registration.AllTypes.Of<IPresenter>().FromAssembly(executingAssembly));
            _container.Register(
                Castle.MicroKernel.Registration.AllTypes.Of<IMonthlyImportHandler>().FromAssembly(executingAssembly));
            
            DomainEvents.Raise(new ProgressMessage() { Content = Properties.Resources.MeteoIoC_Initialize_Initialisiere_Views, Progress = 60 });
           
            _container.Register(
                Castle.MicroKernel.Registration.AllTypes.Of<IView>().FromAssembly(executingAssembly));
            
            {
                // CreateView is transient, so each resolve returns a new view rather than a shared
                // one.
                _container.Register(Castle.MicroKernel.Registration.Component.For<CreateView>().LifeStyle.Transient);
                _container.Register(Castle.MicroKernel.Registration.Component.For<ICountryModel>().ImplementedBy<CountryModel>());
            }
            DomainEvents.Raise(new ProgressMessage() { Content = Properties.Resources.MeteoIoC_Initialize_Initialisierung_abgeschlossen, Progress = 90 });

            _container.Register(
                      Castle.MicroKernel.Registration.Component.For<ILocationImporter>().ImplementedBy<LocationImporter>()
                   );
            ImportManagerInit();
            // Hands the container to Rhino.Commons IoC. The unit-of-work factory that the pool
            // thread adds goes into this same container, so it becomes visible through IoC as
            // well.
            IoC.Initialize(_container);
            int i = 1;
            // Polls every 100 ms until the worker clears the flag; if database setup was never
            // started, the flag is false and the loop ends at once.
            while (dbConfigPending)
            {
                Thread.Sleep(100);
                i++;
            }
            // The logged figure counts in 100 ms steps and starts one step high, because i starts
            // at 1. No waiting logs 100, and three sleeps log 400.
            _log.Info("db ini time : "+ (100*i));
            DomainEvents.Raise(new ProgressMessage() { Content = Properties.Resources.MeteoIoC_Initialize_Initialisierung_abgeschlossen, Progress = 95 });
        }
    }
}
