using QuareTix.Common.Helper;
using QuareTix.MeteoSynModul.Database;
using QuareTix.Common;
using Ninject.Modules;
using PetaPoco;

namespace QuareTix.MeteoSynModul.Infrastructure
{

	/// <summary>
	/// Every query shares one PetaPoco.Database instance, created once when the module loads and
	/// passed as the "db" constructor argument, so the parameter must keep that name.
	/// </summary>
	public class DatabaseNinjectModule : NinjectModule
	{
		readonly string _connectionString;

		public DatabaseNinjectModule(string ConnectionString)
		{
			this._connectionString = ConnectionString;
		}
		public override void Load()
		{
			var db = new PetaPoco.Database(_connectionString);
			// Singleton scope keeps each query and its shared database object for the life of the
			// kernel.
			Bind<AllCountriesQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<AllLocationsQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<BoundingsQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<CitiesForCountryQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<CountriesWithWeatherFilesQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<LocationDeleteQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<LocationGetQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<LocationsDeleteQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<LocationInsertQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<LocationsInsertListQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<LocationWmoQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<LocationsUpdateListQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
			Bind<LocationUpateQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);			
			Bind<StatesForCountryQuery>().ToSelf().InSingletonScope().WithConstructorArgument("db", db);
		}
	}

	public class ModelViewPresenterNinjectModule : NinjectModule
	{
		public override void Load()
		{

			//Bingings fuer Presenter
			Bind<ICitiesModel>().To<CitiesModel>().InSingletonScope();
			Bind<ICountryModel>().To<CountryModel>().InSingletonScope();
			Bind<InterpolationPresenter>().ToSelf();
			Bind<InterpolationView>().ToSelf();
			Bind<ListPresenter>().ToSelf();
			Bind<ListView>().ToSelf();		
			Bind<LocationPresenterBase>().ToSelf().InSingletonScope();
			Bind<MapPresenter>().ToSelf();
			Bind<MapView>().ToSelf();            
			Bind<WbvImportPresenter>().ToSelf();
			Bind<WbvImportView>().ToSelf();
			Bind<WbvLocationModel>().ToSelf().InSingletonScope();

		}
	}

	public class ClimaImporterNinjectModule : NinjectModule
	{
		public override void Load()
		{
            // Several IImportManager bindings are registered on purpose; resolving all of them
            // yields one manager per enabled source, while a single Get would find several
            // matches.
            Bind<IImportManager>().To<MeteonormImportManager>();
            Bind<IImportManager>().To<WbvImportManager>();

            // Contextual bindings pair each import manager with its own file converter.
            Bind<IClimaConverter>().To<WbvFileConverter>().WhenInjectedInto<WbvImportManager>();
            Bind<IClimaConverter>().To<MeteonormFileConverter>().WhenInjectedInto<MeteonormImportManager>();

			Bind<ILocationImporter>().To<LocationImporter>();
			// Feature toggles are read while the kernel loads, so switching them later does not
			// change which importers exist.
			if (FeatureToggle.IsOn("solargis"))
			{
				Bind<IImportManager>().To<SolarGisHourlyImportManager>();
				Bind<IClimaConverter>().To<SolarGisHourlyFileConverter>().WhenInjectedInto<SolarGisHourlyImportManager>();
				// These converters have no injection condition, so they are also returned when all
				// IClimaConverter bindings are requested.
				Bind<IClimaConverter>().To<SolarGisConverter>();
				Bind<IClimaConverter>().To<SolarGisHourlyFileConverter>();

			}
			
			if (FeatureToggle.IsOn("try"))
			{
				Bind<IImportManager>().To<TryImportManager>();
				Bind<IClimaConverter>().To<TryFileConverter>().WhenInjectedInto<TryImportManager>();
			}
			if(FeatureToggle.IsOn("interpolation"))
			{
				// Bound without a condition, so it also appears among all IClimaConverter
				// bindings.
				Bind<IClimaConverter>().To<BezugsJahrFormat>();
				Bind<IImportManager>().To<DwdImportManager>();
				Bind<IClimaConverter>().To<DwdConverter>().WhenInjectedInto<DwdImportManager>();
			}
		}
	}

	public class DefaultNinjectModule : NinjectModule
	{
		readonly string _mndPath;
		public DefaultNinjectModule(string mndPath)
		{
			_mndPath = mndPath;
		}

		public override void Load()
		{
			Bind<Bounding>().ToSelf().InSingletonScope();
			Bind<ConfigObj>().ToSelf().InSingletonScope();			
			Bind<Maintenance>().ToSelf().InSingletonScope();
			Bind<Country>().ToSelf().InSingletonScope();
			Bind<CreateView>().ToSelf();
			Bind<DbVersion>().ToSelf().InSingletonScope();
			Bind<DWDImporter>().ToSelf().InSingletonScope();
			Bind<IniFileHelper>().ToSelf().InSingletonScope();
			Bind<IGeoWebServices>().To<GeoWebServices>();
			Bind<IMapApi>().To<MapApi>();
			Bind<MeteonormHours>().ToSelf().InSingletonScope();
			Bind<IMeteoSynApi>().To<MeteoSynApi>().InSingletonScope();
            // The "mndPath" argument name must match the Meteonorm7 constructor parameter.
            Bind<IMeteonormRepository>().To<Meteonorm7>().InSingletonScope().WithConstructorArgument("mndPath", _mndPath);
            Bind<UserSettings>().ToSelf().InSingletonScope();
            Bind<WbvContent>().ToSelf().InSingletonScope();
            Bind<IWbvCreator>().To<WbvCreator>().InSingletonScope();
            Bind<IWBVFileWriter>().To<WBVFileWriter>().InSingletonScope();            
            Bind<IWbvHeader>().To<WbvHeader>().InSingletonScope();
			Bind<WbvImportManager>().ToSelf();
			Bind<TemperatureConverter>().ToSelf();
			Bind<IrradiationConverter>().ToSelf();
            Bind<WebHelper>().ToSelf().InSingletonScope();
		}
	}
}
