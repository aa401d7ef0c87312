/*
 * Builds one shared Castle Windsor container from an IoCFactoryConfiguration and hands out
 * components from it. Initzialize(config) stores the configuration and creates a new container. It
 * registers the two Entity Framework contexts, using connection strings from the configuration or
 * built from SQL Server Compact file paths. It then registers every public class of the optional
 * assemblies and of the executable assembly. Resolve<T> reads that shared container, so
 * Initzialize must run first; both overloads wrap any failure in an Exception whose message names
 * the overload.
 */
using System;
using System.Data.EntityClient;
using Castle.MicroKernel;
using Castle.MicroKernel.Registration;
using Castle.MicroKernel.Releasers;
using Castle.Windsor;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.IoC
{
    public class IoCFactory
    {
        public IoCFactory()
        { }

        /// <summary>
        /// Null until the first Initzialize call, and replaced by a new container on every later
        /// call.
        /// </summary>
        private static WindsorContainer m_WindsorContainer;
        private static IoCFactoryConfiguration m_IoCFactoryConfiguration;

        /// <summary>
        /// The configuration is stored before the container is built because RegisterComponents
        /// reads it for the connection strings and the executable name.
        /// </summary>
        public static void Initzialize(IoCFactoryConfiguration ioCFactoryConfiguration)
        {
            IoCFactory.m_IoCFactoryConfiguration = ioCFactoryConfiguration;
            IoCFactory.Initzialize();
        }

        public static T Resolve<T>()
        {
            // Before Initzialize the container is null, and the resulting NullReferenceException
            // is wrapped here like any other resolution failure.
            try
            { return IoCFactory.m_WindsorContainer.Resolve<T>(); }
            catch (Exception ex)
            { throw new Exception("IoCFactory.Resolve", ex); }
        }

        public static T Resolve<T>(object arguments)
        {
            try
            {
                // Arguments takes the properties of the given object, e.g. new { connectionString
                // = s }, which Windsor matches by name to constructor parameters of T.
                return IoCFactory.m_WindsorContainer.Resolve<T>
                (
                    new Arguments(arguments)
                );
            }
            catch (Exception ex)
            { throw new Exception("IoCFactory.Resolve(object arguments)", ex); }
        }

        private static void Initzialize()
        {
            m_WindsorContainer = new WindsorContainer();
            IoCFactory.RegisterComponents();
        }

        private static void RegisterComponents()
        {
            // Windsor then keeps no reference to resolved instances, so transient components need
            // not be released through the container to be collected.
            m_WindsorContainer.Kernel.ReleasePolicy = new NoTrackingReleasePolicy();

            // Only an empty string selects the built connection, and empty is the configuration's
            // default; e.g. SdfFilePath pv.sdf yields an entity connection string whose provider
            // part is Data Source=pv.sdf.
            string connectionStringProductDb = IoCFactory.m_IoCFactoryConfiguration.ConnectionStringProductDb.Equals(string.Empty) ? GetConnectionString() : IoCFactory.m_IoCFactoryConfiguration.ConnectionStringProductDb;

            // One registration serves all three service types; each resolve creates a new
            // PvDbContext whose constructor parameter connectionString receives the chosen value.
            m_WindsorContainer.Register
            (
                Component.For<PvDbContext, IMainModuleContext, IQueryableContext>()
                .Parameters(Parameter.ForKey("connectionString").Eq(connectionStringProductDb))
                .LifeStyle.Transient
            );

            // A given consumption connection string is used as it is; otherwise it is built from
            // ConsumptionSdfFilePath.
            connectionStringProductDb = string.IsNullOrEmpty(IoCFactory.m_IoCFactoryConfiguration.ConnectionStringConsumptionDb) ? GetConsumptionConnectionString() : IoCFactory.m_IoCFactoryConfiguration.ConnectionStringConsumptionDb;

            m_WindsorContainer.Register
            (
                Component.For<ConsumptionDbContext>()
                .Parameters(Parameter.ForKey("connectionString").Eq(connectionStringProductDb))
                .LifeStyle.Transient
            );

            // Each optional assembly is registered only when it loads; every public class becomes
            // a transient component under its default interfaces, e.g. a class ProductFacade under
            // IProductFacade.
            if (IoCFactory.CanLoad("QuareTix.PV.3AOP"))
            m_WindsorContainer.Register
            (
                Types.FromAssemblyNamed("QuareTix.PV.3AOP")
                .Where(n => n.IsClass && n.IsPublic)
                .WithService.DefaultInterfaces()
                .LifestyleTransient()
            );
            if (IoCFactory.CanLoad("QuareTix.PV.Facades"))
            m_WindsorContainer.Register
            (
                Castle.MicroKernel.Registration.AllTypes.FromAssemblyNamed("QuareTix.PV.Facades")
                .Where(n => n.IsClass && n.IsPublic)
                .WithService.DefaultInterfaces()
                .LifestyleTransient()
            );

            if (IoCFactory.CanLoad("QuareTix.PV.Adapter"))
            m_WindsorContainer.Register
            (
                Castle.MicroKernel.Registration.Types.FromAssemblyNamed("QuareTix.PV.Adapter")
                .Where(n => n.IsClass && n.IsPublic)
                .WithService.DefaultInterfaces()
                .LifestyleTransient()
            );

            // The repositories (IRepository<T> and the product repositories) live in QuareTix.PV.DB.
            if (IoCFactory.CanLoad("QuareTix.PV.DB"))
            m_WindsorContainer.Register
            (
                Castle.MicroKernel.Registration.Types.FromAssemblyNamed("QuareTix.PV.DB")
                .Where(n => n.IsClass && n.IsPublic)
                .WithService.DefaultInterfaces()
                .LifestyleTransient()
            );

            // This registration has no CanLoad guard, so ExeName must name a loadable assembly or
            // Initzialize fails.
            m_WindsorContainer.Register
            (
                Castle.MicroKernel.Registration.Types.FromAssemblyNamed(m_IoCFactoryConfiguration.ExeName)
                .Where(n => n.IsClass && n.IsPublic)
                .WithService.DefaultInterfaces()
                .LifestyleTransient()
            );
        }

        /// <summary>
        /// True when the named assembly can be loaded. QuareTix.PV.3AOP, QuareTix.PV.Facades and
        /// QuareTix.PV.Adapter are built by no part, so their registrations are skipped.
        /// </summary>
        private static bool CanLoad(string assemblyName)
        {
            // Only FileNotFoundException counts as absent; other load errors, such as
            // BadImageFormatException, propagate out of Initzialize.
            try
            {
                System.Reflection.Assembly.Load(assemblyName);
                return true;
            }
            catch (System.IO.FileNotFoundException)
            {
                return false;
            }
        }

        private static string GetConnectionString()
        {
            string pathToEfSdfFile = IoCFactory.m_IoCFactoryConfiguration.SdfFilePath;
            // The file path is inserted as is, without quoting, as the store's data source.
            string sb = string.Format(@"Data Source={0}", pathToEfSdfFile);
            EntityConnectionStringBuilder entityConnectionStringBuilder = new EntityConnectionStringBuilder();
            // The provider invariant name selects SQL Server Compact 4.0 as the store provider.
            entityConnectionStringBuilder.Provider = @"System.Data.SqlServerCe.4.0";
            // The model mapping is read from resources embedded in the QuareTix.PV.Contracts
            // assembly.
            entityConnectionStringBuilder.Metadata = @"res://QuareTix.PV.Contracts/EfModel.csdl|res://QuareTix.PV.Contracts/EfModel.ssdl|res://QuareTix.PV.Contracts/EfModel.msl";
            entityConnectionStringBuilder.ProviderConnectionString = sb;
            string connectionString = entityConnectionStringBuilder.ToString();

            return connectionString;
        }

        /// <summary>
        /// Builds the string the same way as GetConnectionString, but from ConsumptionSdfFilePath
        /// and the ConsumptionModel metadata resources.
        /// </summary>
        private static string GetConsumptionConnectionString()
        {
            EntityConnectionStringBuilder entityConnectionStringBuilder = new EntityConnectionStringBuilder();
            string pathToEfSdfFile = IoCFactory.m_IoCFactoryConfiguration.ConsumptionSdfFilePath;
            string str = string.Format(@"Data Source={0}", pathToEfSdfFile);

            entityConnectionStringBuilder = new EntityConnectionStringBuilder();
            entityConnectionStringBuilder.Provider = @"System.Data.SqlServerCe.4.0";
            entityConnectionStringBuilder.Metadata = @"res://QuareTix.PV.Contracts/ConsumptionModel.csdl|res://QuareTix.PV.Contracts/ConsumptionModel.ssdl|res://QuareTix.PV.Contracts/ConsumptionModel.msl";
            entityConnectionStringBuilder.ProviderConnectionString = str;
            string  connectionString = entityConnectionStringBuilder.ToString();

            return connectionString;
        }
    }
}
