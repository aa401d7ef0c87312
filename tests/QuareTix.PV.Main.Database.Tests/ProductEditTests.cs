/*
 * Tests the Database menu's presenters and windows against a new SQL Server Compact product
 * database made for each test, holding one user-defined PV module with full electrical data.
 * Presenters are driven through small views that keep the view model, table or messages handed to
 * them, and internal presenter types are created by reflection. Windows the loader opens modally
 * are played from WinForms timers (PlayUser, Clicker) that act in the wanted form and close all
 * other forms. IoCFactory and ConfigInfo are static, so these tests share the "product database"
 * collection with the other database tests and run one at a time; each step resolves and disposes
 * its own PvDbContext.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.ViewModels;
using Xunit;

namespace QuareTix.PV.Main.Database.Tests
{
    /// <summary>
    /// The Database menu's windows on a new product database, wired as PVDBViewLoader wires them:
    /// the PV module editor (DbPvModuleEditPresenter with PvModuleService), the product list
    /// (DBProductPresenter, with the favourites), a product window opened by the loader with its
    /// editor, and the tariff lists (DbListableItemPresenter with TariffService) with their editors.
    /// </summary>
    [Collection("product database")]
    public sealed class ProductEditTests : IDisposable
    {
        /// <summary>
        /// xUnit makes a new instance for each test, so every test gets its own folder and its own
        /// module ID.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "pvmaindb-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// The ID of the one module the constructor stores; most tests edit, list, copy or delete
        /// it.
        /// </summary>
        private readonly Guid moduleId = Guid.NewGuid();

        /// <summary>
        /// Keeps the view model the presenter assigns, so the test can edit it and run its
        /// commands; Initialize does nothing.
        /// </summary>
        private sealed class View<T> : IDbEditView<T>
        {
            public T ViewModel { get; set; }

            public void Initialize()
            {
            }
        }

        /// <summary>The product list window's view: keeps the table and the messages it is handed.</summary>
        private sealed class ListView : IProductView
        {
            /// <summary>
            /// Replaced on every ProductTable assignment, so an assert always reads the table the
            /// presenter set last.
            /// </summary>
            public DataTable Table;
            /// <summary>
            /// The texts the presenter shows the user, such as the demo version's refusal.
            /// </summary>
            public readonly List<string> Messages = new List<string>();
            public DataSet CompanyDataSet { set { } }
            public bool CrcVisible { set { } }
            public bool DeleteBtnEnabled { set { } }
            public bool OKBtnEnabled { set { } }
            public AlsavexShowHelp OnShowHelp { get; set; }
            public DataTable ProductTable { set { Table = value; } }
            public DataTable ProductTypeTable { set { } }
            public DBProductViewModel TreeViewItemViewModel { set { } }
            public bool UserDefinedSelected { set { } }
            public bool WithNotAvailableSelected { set { } }
            public bool WithProductSelection { set { } }
            public void FillTreeView() { }
            public void SelectCompany(Guid companyID) { }
            public void SelectProduct(Guid productID) { }
            public void SetGridColumnEditor(int columnIndex) { }
            public void ShowMessage(string message) { Messages.Add(message); }
            public void UdateCopyProductBtnStatus() { }
            public void UpdateCompanyCategoryBtnStatus() { }
            public void UpdateCompanyFavoritesBtnStatus() { }
            public void UpdateDeleteProductBtnStatus() { }
            public void UpdateEditProductBtnStatus() { }
            public void UpdateNewProductBtnStatus() { }
            public void UpdateProductFavoritesBtnStatus() { }
            public void UpdateSelectBtnStatus() { }
        }

        /// <summary>
        /// Builds both database files, points IoCFactory at them, creates the tables and stores the
        /// module "SW 250".
        /// </summary>
        public ProductEditTests()
        {
            Directory.CreateDirectory(folder);
            QuareTix.Common.Forms.GuiConfig.Instance.ProgrammColors = ColorsPV.Instance;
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
                ExeName = typeof(Favorites).Assembly.GetName().Name,
            });
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                EmptyDatabase.CreateTables(context);
                // The module is made from the template and filled so that the editor's checks
                // pass: the MPP voltage of 30.5 lies below the open-circuit voltage of 37.5, and
                // the stored MPP current of 8.2 is what later tests expect to find unchanged.
                var module = context.NewPV_ModuleFromTemplate(moduleId);
                module.Name = "SW 250";
                module.IsUserDefined = true;
                module.IsAvailable = true;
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
                // The cell type is the first row that EmptyDatabase.CreateTables put in; First
                // throws if that table is empty.
                module.PV_CellType = context.PV_CellTypeSet.First();
                context.SaveChanges();
            }
        }

        public void Dispose()
        {
            // Deletion is best effort: an IOException leaves the folder behind instead of failing
            // the test.
            try
            {
                Directory.Delete(folder, true);
            }
            catch (IOException)
            {
            }
        }

        /// <summary>
        /// Reads through a new context, so the value comes from the database and not from an entity
        /// the presenter's context still holds.
        /// </summary>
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
                // Intialize assigns the view models of the product and module views, which the
                // test then edits and commands.
                new DbPvModuleEditPresenter(productView, moduleView, new View<DBBasicDataViewModel>(), service, null, moduleId, false).Intialize();
                // Lowering the MPP current from 8.2 to 8.0 keeps every check satisfied, so OK can
                // save.
                moduleView.ViewModel.MPP_Current = 8.0;

                // CanExecute must be true first, so the save below is one the user could have
                // made.
                Assert.True(productView.ViewModel.OKCommand.CanExecute(null));
                productView.ViewModel.OKCommand.Execute(null);
            }

            // The new current is read back both straight from the database and through a new
            // service's view model.
            Assert.Equal(8.0, StoredMppCurrent(moduleId));
            using (var service = new PvModuleService())
            {
                Assert.Equal(8.0, service.GetPvModuleViewModelForId(moduleId).MPP_Current);
            }
        }

        /// <summary>
        /// The PV module editor (PVDBViewLoader.LoadPVModuleEditView): its general data list the certificates by name;
        /// Add and Remove move them between the lists, and OK saves the module's certificates.
        /// </summary>
        [Fact]
        public void CertificatesMovedInTheModuleEditorAreSaved()
        {
            // Two certificates are stored, and the module's remaining numeric fields are filled,
            // before the editor opens.
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                context.CertificateSet.AddObject(new Certificate { ID = Guid.NewGuid(), Description = "IEC 61215" });
                context.CertificateSet.AddObject(new Certificate { ID = Guid.NewGuid(), Description = "IEC 61730" });
                // The editor's OK needs every numeric field filled.
                var module = context.Products.OfType<Products_PVModule>().Single(p => p.ID == moduleId);
                module.IAM = 0.05;
                module.OutputpowerCoefficient = -0.43;
                module.RedEff200 = 0;
                context.SaveChanges();
            }
            var shown = new List<string>();
            using (PlayUser<GUI.FormProductEdit>(form =>
            {
                // Looks up a list box of the editor by name anywhere in its control tree.
                Func<string, ListBox> list = name => (ListBox)form.Controls.Find(name, true)[0];
                // Selects the item at index in the named list and presses the named button, as the
                // user would.
                Action<string, int, string> move = (name, index, button) =>
                {
                    list(name).SelectedIndex = index;
                    ((Button)form.Controls.Find(button, true)[0]).PerformClick();
                };
                // The available list first holds both certificates by description.
                shown.AddRange(list("ListBoxProducts").Items.Cast<object>().Select(list("ListBoxProducts").GetItemText));
                // Moving index 1 and then index 0 with Add empties the available list and gives
                // the module both certificates, IEC 61730 first; Remove on index 0 then sends IEC
                // 61730 back, so the first items are IEC 61730 on the left and IEC 61215 on the
                // right.
                move("ListBoxProducts", 1, "btnAdd");
                move("ListBoxProducts", 0, "btnAdd");
                move("ListBoxCertificates", 0, "btnRem");
                shown.AddRange(new[] { "ListBoxProducts", "ListBoxCertificates" }.Select(name => list(name).GetItemText(list(name).Items[0])));
                ((Button)form.Controls.Find("buttonOK", true)[0]).PerformClick();
            }))
            {
                new PVDBViewLoader().LoadPVModuleEditView(false, moduleId);
            }

            // Two names from the opening list, then the first item of each list after the moves,
            // as traced above.
            Assert.Equal(new[] { "IEC 61215", "IEC 61730", "IEC 61730", "IEC 61215" }, shown);
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                // Only the certificate left in the module's list is stored for it.
                Assert.Equal(new[] { "IEC 61215" }, context.ProductCertificateSet.Where(c => c.Products.ID == moduleId).Select(c => c.Certificates.Description));
            }
        }

        [Fact]
        public void MppVoltageAboveOpenCircuitVoltageIsRefused()
        {
            var productView = new View<DBProductEditViewModel>();
            var moduleView = new View<DbPvModuleViewModel>();
            using (var service = new PvModuleService())
            {
                // Same editor set-up as the save test, but the values below break a check.
                new DbPvModuleEditPresenter(productView, moduleView, new View<DBBasicDataViewModel>(), service, null, moduleId, false).Intialize();
                // An MPP voltage of 40 lies above the open-circuit voltage of 37.5, so OK must be
                // refused with at least one entry in the error dictionary.
                moduleView.ViewModel.MPP_Voltage = 40;
                moduleView.ViewModel.MPP_Current = 8.0;

                Assert.False(productView.ViewModel.OKCommand.CanExecute(null));
                Assert.NotEmpty(productView.ViewModel.ErrorDictionary);
            }

            // OK was never executed, so the stored MPP current is still the constructor's 8.2, not
            // the 8.0 set in the editor.
            Assert.Equal(8.2, StoredMppCurrent(moduleId));
        }
        [Fact]
        public void CopiedModuleIsANewUserProductOfTheSameCompany()
        {
            // A repository for PV modules with no constraint manager; the copy works on the stored
            // module entity.
            var repository = new ProductRepository3<Products_PVModule>(new Favorites(), null, DBProductTypeInfo.PvModuleId, null);

            // The copy must be stored under a new ID, as a user-defined product of the original's
            // company with the same data.
            var copy = repository.CopyProduct(repository.GetEntityFromID(moduleId));

            Assert.NotEqual(moduleId, copy.ID);
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                // Both modules named "SW 250" are read with only the fields compared below.
                var modules = context.Products.OfType<Products_PVModule>().Where(p => p.Name == "SW 250")
                    .Select(p => new { p.ID, p.IsUserDefined, p.OpenCircuitVoltage, CompanyId = p.Company.ID }).ToList();
                Assert.Equal(2, modules.Count);
                var stored = modules.Single(p => p.ID == copy.ID);
                Assert.True(stored.IsUserDefined);
                Assert.Equal(37.5, stored.OpenCircuitVoltage);
                Assert.Equal(modules.Single(p => p.ID == moduleId).CompanyId, stored.CompanyId);
            }
        }
    
        /// <summary>A product list (PV modules, batteries) as PVDBViewLoader.LoadPVModuleView / LoadBatterieView sets it up (the presenter is internal).</summary>
        private static IProductPresenter ProductList<T>(Guid productTypeId, bool registered, ListView view, Action<DBProductPresenterConfiguration> configure = null) where T : Product, new()
        {
            // IsRegistered chooses the full version (true) or the demo version (false), which
            // DemoVersionRefusesToDeleteAModule relies on.
            var constraints = new ConstraintManager { IsRegistered = registered };
            var configuration = new DBProductPresenterConfiguration
            {
                IConstraintManager = constraints,
                IProductRepository = new ProductRepository3<T>(new Favorites(), null, productTypeId, constraints),
                IdbViewLoader = new PVDBViewLoader(),
                ProductTypeId = productTypeId,
            };
            // The hook runs before the presenter is created, so a replaced repository or selection
            // settings are what the presenter gets.
            configure?.Invoke(configuration);
            // The presenter is internal and generic: its open type is found by name with the arity
            // suffix, then closed over the product entity type.
            var type = typeof(PVDBViewLoader).Assembly.GetType("QuareTix.PV.Main.DBProductPresenter`1").MakeGenericType(typeof(T));
            // The configuration is passed as the only constructor argument.
            var presenter = (IProductPresenter)Activator.CreateInstance(type, configuration);
            // The view is set before Initialize, which hands the product table to it;
            // ListView.Table stays null until then.
            presenter.IProductView = view;
            presenter.Initialize();
            return presenter;
        }

        [Fact]
        public void ModuleListAddsToFavouritesFiltersAndDeletes()
        {
            var view = new ListView();
            var list = ProductList<Products_PVModule>(DBProductTypeInfo.PvModuleId, true, view);
            // Right after Initialize the table is empty even though the module is stored.
            Assert.Equal(0, view.Table.Rows.Count);

            // Adding the module to the favourites needs it selected first.
            list.SelectedProductID = moduleId;
            list.AddProductToFavorites();
            // The company's node under Favourites is chosen in the tree.
            list.SelectedCompanyID = list.SelectedCompanyID;
            // The company node under Favourites is now chosen, and the table lists the module as
            // its one row; a new Favorites instance sees the entry too.
            Assert.Equal(1, view.Table.Rows.Count);
            Assert.True(new Favorites().IsProductInFavorites(moduleId));

            // The wildcard "*250" matches "SW 250" and keeps the row; "XY*" matches nothing and
            // empties the table.
            list.FilterProduct("*250");
            Assert.Equal(1, view.Table.Rows.Count);
            list.FilterProduct("XY*");
            Assert.Equal(0, view.Table.Rows.Count);

            // The filter left the table empty, so the module is selected again by ID before
            // Delete.
            list.SelectedProductID = moduleId;
            list.DeleteProduct();
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                // The registered version really deletes: no product with the module's ID is left.
                Assert.False(context.Products.Any(p => p.ID == moduleId));
            }
        }

        /// <summary>Gives the product list its ID column, as FormProduct reads it (the product types' field lists are hidden strings).</summary>
        private sealed class IdColumn : Castle.DynamicProxy.IInterceptor
        {
            /// <summary>
            /// GetFieldInfo calls get a list with one ID field under a new GUID; every other call
            /// goes on to the real repository through Proceed.
            /// </summary>
            public void Intercept(Castle.DynamicProxy.IInvocation invocation)
            {
                if (invocation.Method.Name == "GetFieldInfo")
                    invocation.ReturnValue = new List<ProductFieldInfo> { new ProductFieldInfo { FieldName = "ID", Id = Guid.NewGuid() } };
                else
                    invocation.Proceed();
            }
        }

        /// <summary>
        /// The battery selection's (PVDBViewLoader.LoadBatterieWithSelectionList) menu of the company node in the product list:
        /// adding the company's products ticks its module in the selection, and removing them unticks it.
        /// </summary>
        [Fact]
        public void CompanysProductsAreAddedToTheSelectionAndRemovedAgain()
        {
            var selection = new List<Guid>();
            var list = ProductList<Products_PVModule>(DBProductTypeInfo.PvModuleId, true, new ListView(), configuration =>
            {
                // The configured repository is wrapped in a proxy with the same interface, so only
                // GetFieldInfo changes.
                configuration.IProductRepository = new Castle.DynamicProxy.ProxyGenerator().CreateInterfaceProxyWithTarget(configuration.IProductRepository, new IdColumn());
                configuration.ShowSelection = true;
                // The presenter adds to and removes from this list itself, so the test reads the
                // same list object afterwards.
                configuration.SelectionList = selection;
            });
            // As in the favourites test, the module is added to the favourites and its company
            // node chosen before the company menu is used.
            list.SelectedProductID = moduleId;
            list.AddProductToFavorites();
            list.SelectedCompanyID = list.SelectedCompanyID;

            // Adding the company's products puts its only module into the selection; removing them
            // leaves the selection empty.
            list.AddCompanyToCategory();
            Assert.Equal(new[] { moduleId }, selection);
            list.RemoveCompanyFromCategory();
            Assert.Empty(selection);
        }

        /// <summary>The module list's companies (ProductRepository3.GetAllCompaniesForProductType) narrowed to certificates.</summary>
        [Fact]
        public void ModuleCompaniesAreNarrowedToTheChosenCertificates()
        {
            // One ID for the new certificate and one for the new company whose module carries it.
            Guid certificate = Guid.NewGuid(), certified = Guid.NewGuid();
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var iec = new Certificate { ID = certificate, Description = "IEC 61215" };
                context.CertificateSet.AddObject(iec);
                // A second company, "Certified Solar", with a module "CS 300" linked to the
                // certificate; the constructor's module has no certificate.
                var company = new Company { ID = certified, Name = "Certified Solar", IsUserDefined = true, CreatedAt = DateTime.Now, UpdatedAt = DateTime.Now, CreatedBy = "test" };
                var module = context.NewPV_ModuleFromTemplate(Guid.NewGuid());
                module.Name = "CS 300";
                module.Company = company;
                module.PV_CellType = context.PV_CellTypeSet.First();
                context.ProductCertificateSet.AddObject(new ProductCertificate { ID = Guid.NewGuid(), UpdatedAt = DateTime.Now, Products = module, Certificates = iec });
                context.SaveChanges();
            }
            var repository = new ProductRepository3<Products_PVModule>(new Favorites(), null, DBProductTypeInfo.PvModuleId, null);

            // Without a certificate filter both module companies are listed; with it, only the
            // company whose module has the certificate.
            Assert.Equal(2, repository.GetAllCompaniesForProductType(false, false, null).Count);
            Assert.Equal(new[] { certified }, repository.GetAllCompaniesForProductType(false, false, new[] { certificate }).Select(c => c.ID));
        }

        [Fact]
        public void FavouritesAreKeptWhenReadAndWrittenAgain()
        {
            var company = Guid.NewGuid();
            var country = Guid.NewGuid();
            // Each call uses a new Favorites instance, so the entries can only be found again if
            // Favorites keeps them between instances.
            new Favorites().AddProduct(company, moduleId);
            new Favorites().AddTarif(country, Guid.NewGuid());

            // A further product of the same company is added; the earlier product and the tariff's
            // country must both still be found.
            var favourites = new Favorites();
            favourites.AddProduct(company, Guid.NewGuid());

            Assert.True(new Favorites().IsProductInFavorites(moduleId));
            Assert.True(new Favorites().IsCountryInFavorites(country));
        }

        /// <summary>
        /// The favourites window's lists (Database, Favourites: DbConfigureFavoritesPresenter as PVDBViewLoader.ConfigureFavorites
        /// sets it up), from the stored procedures: the products or tariffs of the chosen type and the favourites among them.
        /// </summary>
        [Fact]
        public void FavouritesWindowListsTheProductsAndTheFavouritesOfTheChosenType()
        {
            var country = Guid.NewGuid();
            var tariff = Guid.NewGuid();
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                // Country and tariff are written with SQL: the tariff counts as a demand tariff
                // and is available, so it shows among the demand tariffs and is not discontinued.
                context.ExecuteStoreCommand("INSERT INTO [Country] ([ID], [Name], [UpdatedAt]) VALUES ({0}, 'Canada', {1})", country, DateTime.Now);
                context.ExecuteStoreCommand("INSERT INTO [Tariff] ([ID], [CountryID], [CreatedAt], [UpdatedAt], [TypeOfCustomer], [Name], [IsDemandTariff], [IsAvailable]) VALUES ({0}, {1}, {2}, {2}, 0, 'Residential 2016', 1, 1)", tariff, country, DateTime.Now);
            }
            // The module and the tariff become favourites before the window's presenter reads
            // them.
            new Favorites().AddProduct(DBProductTypeInfo.PvCompanyId, moduleId);
            new Favorites().AddTarif(country, tariff);
            var view = new View<DbConfigureFavoritesViewModel>();
            // The presenter opens on the PV module type, so the first list names manufacturers and
            // both tables hold the one module.
            new Model.DB.DbConfigureFavoritesPresenter(view, DBProductTypeInfo.PvModuleId).Initialize();
            Assert.Equal("Manufacturer", view.ViewModel.CompaniesOrCountries[view.ViewModel.SelectedCompanyOrCountry]);
            Assert.Equal(new object[] { "SW 250" }, view.ViewModel.ProductOrTarifsTable.Rows.Cast<DataRow>().Select(r => r["ProdName"]));
            Assert.Equal(new object[] { "SW 250" }, view.ViewModel.FavoritesTable.Rows.Cast<DataRow>().Select(r => r["ProdName"]));

            // Switching to the demand tariff type turns the first list into countries and fills
            // both tables with the tariff.
            view.ViewModel.SelectedProductTypeId = DBProductTypeInfo.DemandTariffId;
            view.ViewModel.OnProductTypeChange.Execute(null);

            Assert.Equal("Canada", view.ViewModel.CompaniesOrCountries[view.ViewModel.SelectedCompanyOrCountry]);
            Assert.Equal(new object[] { "Residential 2016" }, view.ViewModel.ProductOrTarifsTable.Rows.Cast<DataRow>().Select(r => r["ProdName"]));
            Assert.Equal(new object[] { "Residential 2016" }, view.ViewModel.FavoritesTable.Rows.Cast<DataRow>().Select(r => r["ProdName"]));
            // The stored procedures' view of the favourites reports the tariff as not
            // discontinued, since it was stored as available.
            Assert.False(new ProductService2().GetAllFromFavorites().Single(p => p.ProductOrTariffId == tariff).Discontinued);
        }

        [Fact]
        public void FavouriteUntickedAndAddedAgainInTheFavouritesWindowIsSaved()
        {
            new Favorites().AddProduct(DBProductTypeInfo.PvCompanyId, moduleId);
            var view = new View<DbConfigureFavoritesViewModel>();
            new Model.DB.DbConfigureFavoritesPresenter(view, DBProductTypeInfo.PvModuleId).Initialize();

            // Unticking and ticking the module again before OK must leave it among the favourites
            // once OK saves.
            view.ViewModel.OnRemoveFavorite.Execute(moduleId);
            view.ViewModel.OnAddFavorite.Execute(moduleId);
            view.ViewModel.OnOk.Execute(null);

            Assert.True(new Favorites().IsProductInFavorites(moduleId));
        }

        [Fact]
        public void DemoVersionRefusesToDeleteAModule()
        {
            var view = new ListView();
            // An unregistered constraint manager makes the list behave as the demo version.
            var list = ProductList<Products_PVModule>(DBProductTypeInfo.PvModuleId, false, view);

            list.SelectedProductID = moduleId;
            list.DeleteProduct();

            // The demo version shows its refusal as the only message, and the stored MPP current
            // proves the module is untouched.
            Assert.Equal(new[] { Properties.Resources.rs_DieseFunktionIstInDerDemoversionNichtVerfuegbar }, view.Messages);
            Assert.Equal(8.2, StoredMppCurrent(moduleId));
        }

        [Fact]
        public void NewInTheBatteryListMakesLeadAcidBatteriesInTheEditor()
        {
            // The battery list in the full version; New opens an editor for a new battery each
            // time.
            var list = ProductList<Products_PVBattery>(DBProductTypeInfo.PvBatterieId, true, new ListView());
            var types = new List<string>();
            // Counts the ticks on which an editor was found: the condition only increments it when
            // editor is not null.
            int ticks = 0;
            var timer = new Timer { Interval = 100 };
            // Plays the user in the editor that New opens: reads the type it shows and presses OK.
            timer.Tick += (sender, e) =>
            {
                foreach (var form in Application.OpenForms.Cast<Form>().ToList())
                {
                    var editor = form as GUI.FormProductEdit;
                    // Forms other than the editor are closed; once an editor has been met on more
                    // than 50 ticks it is closed as well, so a New that keeps its editor open
                    // cannot hang the test.
                    if (editor == null || ++ticks > 50)
                    {
                        form.Close();
                        continue;
                    }
                    // The battery type the editor shows is read from its view model by the
                    // selected type ID before OK is pressed.
                    var battery = ((GUI.UserControlBatterieEdit)QuareTix.Common.Forms.GuiConfig.GetAllControlsFromType(editor, typeof(GUI.UserControlBatterieEdit)).Single()).ViewModel;
                    types.Add(battery.AvailableTypes[battery.SelBatterieTypeID]);
                    ((Button)editor.Controls.Find("buttonOK", true)[0]).PerformClick();
                }
            };
            timer.Start();
            // Each New runs the editor modally, so the timer plays both editors, one after the
            // other.
            list.NewProduct();
            list.NewProduct();
            // The timer is not in a using block and is stopped here after both editors have
            // closed.
            timer.Dispose();

            // Both editors showed the lead-acid type, and both stored batteries carry it.
            Assert.Equal(new[] { "Blei-Säure", "Blei-Säure" }, types);
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                Assert.Equal(new[] { "Blei-Säure", "Blei-Säure" }, context.Products.OfType<Products_PVBattery>().Select(b => b.BatteryTypes.Name).ToList());
            }
        }

        /// <summary>Closes what the windows raise: plays the user in the tariff editor first (choices, name, Save).</summary>
        private static Timer Clicker<TEditor>(string name, string save, params string[] choices)
        {
            // Selects the first entry of every named combo box, enters the tariff name, presses
            // Save, and then, through PlayUser, closes every open form.
            return PlayUser<TEditor>(form =>
            {
                foreach (var choice in choices)
                {
                    ((ComboBox)form.Controls.Find(choice, true)[0]).SelectedIndex = 0;
                }
                form.Controls.Find(name, true)[0].Text = "Tariff 2016";
                ((Button)form.Controls.Find(save, true)[0]).PerformClick();
            });
        }

        /// <summary>Plays the user in the window of type TEditor, then closes what is open.</summary>
        private static Timer PlayUser<TEditor>(Action<Form> use)
        {
            // A copy of OpenForms is taken, since Close removes forms during the loop; use must
            // finish in one call, because the form is closed right after it.
            var timer = new Timer { Interval = 100 };
            timer.Tick += (sender, e) =>
            {
                foreach (var form in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (form is TEditor)
                    {
                        use(form);
                    }
                    form.Close();
                }
            };
            // Callers wrap the timer in using, so it stops once the window's call has returned.
            timer.Start();
            return timer;
        }

        /// <summary>Canada with a utility company in the product database and in the country code file, as the tariff windows need them.</summary>
        private Guid AddCanada()
        {
            // Canada is stored with its tariff country ID and added to the country code file named
            // by the resource, in the folder ConfigInfo.ConfigDir now points at.
            var canada = new Guid(DefaultTariffs.CANADA);
            ConfigInfo.ConfigDir = folder;
            File.WriteAllText(Path.Combine(folder, Properties.Resources.RS_CountrycodesDeu), "CAN Canada\n");
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var country = Country.CreateCountry(canada, DateTime.Now);
                country.Name = "Canada";
                context.CountrySet.AddObject(country);
                context.SaveChanges();
                // A utility company for Canada is inserted with SQL, so the demand tariff editor
                // has an entry to choose in its utility combo box.
                context.ExecuteStoreCommand("INSERT INTO [UtilityCompany] ([ID], [CountryID], [Name], [CreatedAt], [UpdatedAt]) VALUES ({0}, {1}, 'Hydro', {2}, {2})", Guid.NewGuid(), canada, DateTime.Now);
            }
            return canada;
        }

        /// <summary>
        /// A tariff added in the tariff list (PVDBViewLoader.LoadDemandTariffView / LoadProductionTarifView)
        /// through its editor, then listed, in the favourites and deleted.
        /// </summary>
        private void AddFavourAndDelete<TViewModel, TEditor>(bool demand, string name, string save, params string[] choices)
            where TViewModel : class, IDbItem
        {
            // A tariff service for demand or feed-in tariffs with Canada as the only translated
            // country drives the list presenter.
            var canada = AddCanada();
            var tariffs = new View<ListableItemViewModel>();
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var service = new TariffService(context) { IsDemandTarif = demand, TranslatedCountries = new Dictionary<Guid, string> { { canada, "Canada" } } };
                new DbListableItemPresenter<TViewModel>(tariffs, new PVDBViewLoader(), service, new DbListableItemPresenterConfiguration(), Guid.Empty).Initialize();
                // NewItem opens the editor TEditor; Clicker fills and saves it, so on return the
                // new tariff is listed and selected.
                using (Clicker<TEditor>(name, save, choices))
                {
                    tariffs.ViewModel.NewItem.Execute(null);
                }
                Assert.Equal(new[] { "Tariff 2016" }, tariffs.ViewModel.ItemsTable.Rows.Cast<DataRow>().Select(r => r["Name"]));
                var id = tariffs.ViewModel.SelectedItem;
                // The list is expected to make the new tariff a favourite as it adds it.
                Assert.True(new Favorites().IsTarifInFavorites(id));

                // Deleting the selected tariff must empty both the list's table and the database's
                // tariffs.
                tariffs.ViewModel.DeleteItem.Execute(null);
            }

            Assert.Equal(0, tariffs.ViewModel.ItemsTable.Rows.Count);
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                Assert.False(context.Tariffs.Any());
            }
        }

        [Fact]
        public void DemandTariffAddedInTheEditorIsListedFavouredAndDeleted()
        {
            // The demand tariff editor needs a country and a utility company chosen, so both combo
            // boxes are named.
            AddFavourAndDelete<DbDemandTarifEditViewModel, GUI.FormDemandTariff>(true, "txt_Name", "btn_Save", "cbo_Countryname", "cbo_utility_company");
        }

        [Fact]
        public void FeedInTariffAddedInTheEditorIsListedFavouredAndDeleted()
        {
            // The feed-in tariff editor only needs a country chosen.
            AddFavourAndDelete<ProductionTariffViewModel, GUI.FormProductionTariff>(false, "textBoxName", "buttonSave", "comboBoxCountry");
        }

        /// <summary>
        /// The feed-in tariff list window (FormListableItem with DbListableItemPresenter, as PVDBViewLoader.LoadProductionTarifView
        /// builds it) opens on the tariff it holds, and New in its toolbar adds a second tariff that the list then selects.
        /// </summary>
        [Fact]
        public void FeedInTariffListWindowOpensOnItsTariffAndSelectsTheNewOne()
        {
            var canada = AddCanada();
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var service = new TariffService(context) { IsDemandTarif = false, TranslatedCountries = new Dictionary<Guid, string> { { canada, "Canada" } } };
                // One tariff is stored before the list window is built, with its ID passed to the
                // presenter as the one to open on.
                var tariff = service.GetNewViewModel();
                service.SaveViewModel(tariff);
                var window = new GUI.FormListableItem();
                new DbListableItemPresenter<ProductionTariffViewModel>(window, new PVDBViewLoader(), service, new DbListableItemPresenterConfiguration(), tariff.ID).Initialize();
                var grid = (Infragistics.Win.UltraWinGrid.UltraGrid)window.Controls.Find("gridItems", true)[0];
                // The grid's active row points back at the bound DataRow, whose ID and Name
                // columns the asserts compare.
                Func<DataRow> active = () => ((DataRowView)grid.ActiveRow.ListObject).Row;
                Assert.Equal(tariff.ID, active()["ID"]);
                // The grid gets its handle, as when the loader shows the window, without the window being open for Clicker to close.
                _ = grid.Handle;

                // New in the toolbar opens the feed-in editor, which Clicker fills and saves; the
                // list window itself was never shown, so Clicker has nothing else to close.
                using (Clicker<GUI.FormProductionTariff>("textBoxName", "buttonSave", "comboBoxCountry"))
                {
                    ((ToolStrip)window.Controls.Find("toolStripGrid", true)[0]).Items["toolBtnNew"].PerformClick();
                }

                // Two rows now, and the active row is the new tariff with the ID the view model
                // holds as selected.
                Assert.Equal(2, grid.Rows.Count);
                Assert.Equal(new object[] { "Tariff 2016", window.ViewModel.SelectedItem }, new[] { active()["Name"], active()["ID"] });
            }
        }

        /// <summary>
        /// The list presenter of PVDBViewLoader.ShowInverterGridConnWithFilter (DbListableItemPresenter_) on the feed-in
        /// tariffs: its table lists them, and a search text leaves only the tariff it finds.
        /// </summary>
        [Fact]
        public void TariffListOfTheFilterPresenterShowsOnlyTheTariffTheSearchFinds()
        {
            var canada = AddCanada();
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var service = new TariffService(context) { IsDemandTarif = false, TranslatedCountries = new Dictionary<Guid, string> { { canada, "Canada" } } };
                // One unnamed tariff and one named "Summer tariff" are stored; the filter
                // presenter lists both.
                service.SaveViewModel(service.GetNewViewModel());
                var summer = service.GetNewViewModel();
                summer.Name = "Summer tariff";
                service.SaveViewModel(summer);
                var tariffs = new View<ListableItemViewModel>();
                new DbListableItemPresenter_<ProductionTariffViewModel>(tariffs, new PVDBViewLoader(), service, new DbListableItemPresenterConfiguration(), Guid.Empty).Initialize();
                Assert.Equal(2, tariffs.ViewModel.ItemsTable.Rows.Count);

                // The lower-case search text still finds "Summer tariff" and leaves only it in the
                // table.
                tariffs.ViewModel.SearchText = "summer";
                tariffs.ViewModel.OnSearchItemsFromText.Execute(null);

                Assert.Equal(new[] { "Summer tariff" }, tariffs.ViewModel.ItemsTable.Rows.Cast<DataRow>().Select(r => r["Name"]));
            }
        }

        /// <summary>
        /// A feed-in tariff of two bands, opened from the tariff list in its window (PVDBViewLoader.EditProductionTarif):
        /// the grid shows each band's rate and share, and a rate and valid-from date changed there are saved and shown again, with the payout duration kept.
        /// </summary>
        [Fact]
        public void FeedInTariffRateAndValidFromChangedInTheWindowAreSavedAndShownAgain()
        {
            var canada = AddCanada();
            var validFrom = new DateTime(2016, 4, 1);
            var shown = new List<object>();
            // Column 1 of the feed-in grid holds a band's rate and column 2 its share; read
            // appends both for every row.
            Func<Form, DataGridView> grid = window => (DataGridView)window.Controls.Find("dataGridViewFeedIn", true)[0];
            Action<Form> read = window => shown.AddRange(grid(window).Rows.Cast<DataGridViewRow>().SelectMany(r => new[] { r.Cells[1].Value, r.Cells[2].Value }));
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var service = new TariffService(context) { IsDemandTarif = false, TranslatedCountries = new Dictionary<Guid, string> { { canada, "Canada" } } };
                var tariff = (ProductionTariffViewModel)service.GetNewViewModel();
                // A second band with rate 0.12 and share 40 is added to the band the new tariff
                // comes with, giving two rows.
                tariff.FeedInTariff.RangeValues.Add(new ProductionTariffRangeValues { Id = Guid.NewGuid(), Key = 1, Range = 40, Value = 0.12 });
                service.SaveViewModel(tariff);
                var tariffs = new View<ListableItemViewModel>();
                new DbListableItemPresenter<ProductionTariffViewModel>(tariffs, new PVDBViewLoader(), service, new DbListableItemPresenterConfiguration(), Guid.Empty).Initialize();
                // EditItem opens the window on the selected tariff.
                tariffs.ViewModel.SelectedItem = tariff.ID;
                using (PlayUser<GUI.FormProductionTariff>(window =>
                {
                    read(window);
                    // The second band's rate goes from 0.12 to 0.15 and the valid-from date is set
                    // before Save.
                    grid(window).Rows[1].Cells[1].Value = 0.15;
                    ((DateTimePicker)window.Controls.Find("dateTimeValidFrom", true)[0]).Value = validFrom;
                    ((Button)window.Controls.Find("buttonSave", true)[0]).PerformClick();
                }))
                {
                    tariffs.ViewModel.EditItem.Execute(null);
                }
                // The second opening reads the grid again, then the valid-from date and the payout
                // duration as shown text.
                using (PlayUser<GUI.FormProductionTariff>(window => { read(window); shown.Add(window.Controls.Find("dateTimeValidFrom", true)[0].Text); shown.Add(window.Controls.Find("numericPayoutDuration", true)[0].Text); }))
                {
                    tariffs.ViewModel.EditItem.Execute(null);
                }
            }

            // The first four values come from the first opening and the next four from the second,
            // where only the second band's rate changed; then the new date and a payout duration
            // of 20.
            Assert.Equal(new object[] { 0.1873, "100", 0.12, "40", 0.1873, "100", 0.15, "40", validFrom.ToShortDateString(), "20" }, shown);
        }

        [Fact]
        public void NewGeneratorWithoutCompanyIsMadeFromTheTemplateAndSavedInItsEditor()
        {
            // Guid.Empty as company makes a generator without one; the asserts show it is stored
            // under the template's company "Enter".
            var id = new ProductRepository3<Products_Generator>(new Favorites(), null, DBProductTypeInfo.GeneratorId, null).NewProduct(Guid.Empty).ID;

            var productView = new View<DBProductEditViewModel>();
            var generatorView = new View<DBGeneratorViewModel>();
            using (var service = new GeneratorService())
            {
                // Intialize assigns the view models; the fuels offered are only "Diesel".
                new DBGeneratorEditPresenter(productView, generatorView, new View<DBBasicDataViewModel>(), service, null, id, false).Intialize();
                Assert.Equal(new[] { "Diesel" }, generatorView.ViewModel.AvailableFuels.Values);
                // The rated power is the value filled here, so OK can save.
                generatorView.ViewModel.AC_RatedPower = 4.5;

                Assert.True(productView.ViewModel.OKCommand.CanExecute(null));
                productView.ViewModel.OKCommand.Execute(null);
            }

            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var stored = context.Products.OfType<Products_Generator>().Where(p => p.ID == id)
                    .Select(p => new { p.AC_RatedPower, p.IsUserDefined, Company = p.Company.Name }).Single();
                Assert.Equal("Enter", stored.Company);
                Assert.True(stored.IsUserDefined);
                Assert.Equal(4.5, stored.AC_RatedPower);
            }
        }

        /// <summary>
        /// The generator editor (PVDBViewLoader.LoadGeneratorEditView) shows the generator's fuel and the phase counts
        /// by name; a phase count picked there is saved with OK.
        /// </summary>
        [Fact]
        public void PhaseCountPickedInTheGeneratorEditorIsSaved()
        {
            var id = new ProductRepository3<Products_Generator>(new Favorites(), null, DBProductTypeInfo.GeneratorId, null).NewProduct(Guid.Empty).ID;
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                // The fuel the editor lists (the template's diesel row is another one).
                var fuel = new FuelNames().Keys.Single();
                context.Products.OfType<Products_Generator>().Single(p => p.ID == id).Fuels = context.Fuels.Single(f => f.ID == fuel);
                context.SaveChanges();
            }
            var shown = new List<string>();
            using (PlayUser<GUI.FormProductEdit>(form =>
            {
                var editor = (GUI.UserControlGeneratorEdit)QuareTix.Common.Forms.GuiConfig.GetAllControlsFromType(form, typeof(GUI.UserControlGeneratorEdit)).Single();
                // The editor's combo boxes are private fields, read through reflection by name.
                Func<string, ComboBox> box = name => (ComboBox)editor.GetType().GetField(name, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(editor);
                shown.Add(box("comboBoxFuel").Text);
                shown.AddRange(box("comboBoxNumberOfPhases").Items.Cast<object>().Select(box("comboBoxNumberOfPhases").GetItemText));
                // The phase count is on page 1 of the editor; the box is focused and then set to
                // its first entry, one phase.
                editor.ActivePage = 1;
                box("comboBoxNumberOfPhases").Focus();
                box("comboBoxNumberOfPhases").SelectedIndex = 0;
                ((Button)form.Controls.Find("buttonOK", true)[0]).PerformClick();
            }))
            {
                new PVDBViewLoader().LoadGeneratorEditView(false, id);
            }

            // The fuel's name and the three phase counts by name, then 1 stored as the phase
            // count.
            Assert.Equal(new[] { "Diesel", "1 phase", "2 phases", "3 phases" }, shown);
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                Assert.Equal(1, context.Products.OfType<Products_Generator>().Single(p => p.ID == id).NumberOfPhases);
            }
        }

        [Fact]
        public void GeneratorWindowOfTheDatabaseMenuEditsInTheGeneratorEditor()
        {
            // The generator list reads a constraints file from ConfigInfo, so an empty one is
            // written in the test folder.
            ConfigInfo.TempDir = folder;
            ConfigInfo.ConstraintsPath = "constraints.xml";
            File.WriteAllText(Path.Combine(folder, "constraints.xml"), "<ConfigConst />");
            var generatorId = Guid.NewGuid();
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                // A user-defined generator of the first stored company, whose ID is the one handed
                // to the list.
                var generator = context.NewProducts_GeneratorFromTemplate(generatorId);
                context.AddToProducts(generator);
                generator.Name = "Diesel 24";
                generator.IsUserDefined = true;
                generator.Company = context.CompanySet.First();
                context.SaveChanges();
            }
            // Shared with the timer: title shows the list was seen, edited that the editor opened,
            // failure any exception from opening it, ticks a bound on the play.
            string title = null;
            bool edited = false;
            Exception failure = null;
            int ticks = 0;
            var timer = new Timer { Interval = 100 };
            // Plays the user: edits the selected generator in the list, closes the editor, then the list.
            timer.Tick += (sender, e) =>
            {
                var forms = Application.OpenForms.Cast<Form>().ToList();
                var editor = forms.OfType<GUI.FormProductEdit>().FirstOrDefault();
                var list = forms.OfType<GUI.FormProduct>().FirstOrDefault();
                // The editor reports in message boxes the fields whose descriptions are hidden strings.
                var messages = forms.Where(f => f != editor && f != list).ToList();
                // Everything is closed after 100 ticks, after a failure, or once the editor has
                // been seen and is gone; so the list closes only after the editor has opened and
                // been closed.
                if (++ticks > 100 || failure != null || (edited && editor == null))
                {
                    forms.ForEach(f => f.Close());
                }
                else if (messages.Count > 0)
                {
                    // Message boxes raised by the editor are closed before anything else.
                    messages.ForEach(f => f.Close());
                }
                else if (editor != null)
                {
                    edited = true;
                    editor.Close();
                }
                else if (list != null && title == null)
                {
                    // The list's title is kept for the assert, and its private presenter is read
                    // through reflection to open the editor.
                    title = list.Text;
                    var presenter = (IProductPresenter)list.GetType().GetField("_Presenter", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(list);
                    // The row is clicked and Edit pressed once this tick has returned (the editor is modal).
                    list.BeginInvoke((Action)(() =>
                    {
                        try
                        {
                            presenter.SelectedProductID = generatorId;
                            presenter.ShowSelectedProduct();
                        }
                        catch (Exception ex)
                        {
                            failure = ex;
                        }
                    }));
                }
            };
            timer.Start();
            bool ok = false;
            // LoadGeneratorView runs the list's loop and returns once the timer has closed the
            // list.
            new PVDBViewLoader().LoadGeneratorView(false, new List<Guid> { generatorId }, ref ok, null);
            timer.Dispose();

            Assert.Null(failure);
            // The list's title is the product type name of generators.
            Assert.Equal(DBProductTypeInfo.ProductNameForProductType(DBProductTypeInfo.GeneratorId), title);
            Assert.True(edited);
        }
    }
}
