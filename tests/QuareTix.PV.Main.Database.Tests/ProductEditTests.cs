using System;
using System.IO;
using System.Linq;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using QuareTix.PV.Main.DB;
using QuareTix.PV.ViewModels;
using Xunit;

namespace QuareTix.PV.Main.Database.Tests
{
    /// <summary>
    /// A PV module edited in the database editor (DbPvModuleEditPresenter with PvModuleService)
    /// on a new product database, wired as the program wires it.
    /// </summary>
    [Collection("product database")]
    public sealed class ProductEditTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "pvmaindb-" + Guid.NewGuid().ToString("N"));
        private readonly Guid moduleId = Guid.NewGuid();

        private sealed class View<T> : IDbEditView<T>
        {
            public T ViewModel { get; set; }

            public void Initialize()
            {
            }
        }

        public ProductEditTests()
        {
            Directory.CreateDirectory(folder);
            System.Data.SqlServerCe.SqlCeProviderFactory.Register();
            foreach (var file in new[] { "QuareTix.PV.sdf", "Consumption.sdf" })
            {
                using (var engine = new System.Data.SqlServerCe.SqlCeEngine("Data Source=" + Path.Combine(folder, file)))
                {
                    engine.CreateDatabase();
                }
            }
            IoCFactory.Initzialize(new IoCFactoryConfiguration
            {
                SdfFilePath = Path.Combine(folder, "QuareTix.PV.sdf"),
                ConsumptionSdfFilePath = Path.Combine(folder, "Consumption.sdf"),
                ExeName = "QuareTix.PV.Main.Database.Tests",
            });
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                EmptyDatabase.CreateTables(context);
                var module = context.NewPV_ModuleFromTemplate(moduleId);
                module.Name = "SW 250";
                module.IsUserDefined = true;
                module.OpenCircuitVoltage = 37.5;
                module.ShortCircuitCurrent = 8.6;
                module.MPP_Voltage = 30.5;
                module.MPP_Current = 8.2;
                module.VoltageCoefficient = -120;
                module.CurrentCoefficient = 4;
                module.G2 = 200;
                module.Uoc2 = 35.2;
                module.Isc2 = 1.72;
                module.Umpp2 = 29.6;
                module.Impp2 = 1.62;
                module.MaxSysVoltage = 1000;
                module.StandardPartLoadOperation = false;
                module.PV_CellType = context.PV_CellTypeSet.First();
                context.SaveChanges();
            }
        }

        public void Dispose()
        {
            try
            {
                Directory.Delete(folder, true);
            }
            catch (IOException)
            {
            }
        }

        private static double? StoredMppCurrent(Guid id)
        {
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                return context.Products.OfType<Products_PVModule>().Single(p => p.ID == id).MPP_Current;
            }
        }

        [Fact]
        public void ModuleEditedAndConfirmedIsSavedAndReadBack()
        {
            var productView = new View<DBProductEditViewModel>();
            var moduleView = new View<DbPvModuleViewModel>();
            using (var service = new PvModuleService())
            {
                new DbPvModuleEditPresenter(productView, moduleView, new View<DBBasicDataViewModel>(), service, null, moduleId, false).Intialize();
                moduleView.ViewModel.MPP_Current = 8.0;

                Assert.True(productView.ViewModel.OKCommand.CanExecute(null));
                productView.ViewModel.OKCommand.Execute(null);
            }

            Assert.Equal(8.0, StoredMppCurrent(moduleId));
            using (var service = new PvModuleService())
            {
                Assert.Equal(8.0, service.GetPvModuleViewModelForId(moduleId).MPP_Current);
            }
        }

        [Fact]
        public void MppVoltageAboveOpenCircuitVoltageIsRefused()
        {
            var productView = new View<DBProductEditViewModel>();
            var moduleView = new View<DbPvModuleViewModel>();
            using (var service = new PvModuleService())
            {
                new DbPvModuleEditPresenter(productView, moduleView, new View<DBBasicDataViewModel>(), service, null, moduleId, false).Intialize();
                moduleView.ViewModel.MPP_Voltage = 40;
                moduleView.ViewModel.MPP_Current = 8.0;

                Assert.False(productView.ViewModel.OKCommand.CanExecute(null));
                Assert.NotEmpty(productView.ViewModel.ErrorDictionary);
            }

            Assert.Equal(8.2, StoredMppCurrent(moduleId));
        }
        [Fact]
        public void CopiedModuleIsANewUserProductOfTheSameCompany()
        {
            var repository = new ProductRepository3<Products_PVModule>(new Favorites(), null, DBProductTypeInfo.PvModuleId, null);

            var copy = repository.CopyProduct(repository.GetEntityFromID(moduleId));

            Assert.NotEqual(moduleId, copy.ID);
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var modules = context.Products.OfType<Products_PVModule>().Where(p => p.Name == "SW 250")
                    .Select(p => new { p.ID, p.IsUserDefined, p.OpenCircuitVoltage, CompanyId = p.Company.ID }).ToList();
                Assert.Equal(2, modules.Count);
                var stored = modules.Single(p => p.ID == copy.ID);
                Assert.True(stored.IsUserDefined);
                Assert.Equal(37.5, stored.OpenCircuitVoltage);
                Assert.Equal(modules.Single(p => p.ID == moduleId).CompanyId, stored.CompanyId);
            }
        }
    }
}
