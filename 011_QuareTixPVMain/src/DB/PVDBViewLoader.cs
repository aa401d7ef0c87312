/*
 * Opens the modal dialogs through which the product database is browsed, selected and edited.
 * Covered are batteries, battery and grid inverters, PV modules, generators, demand and production
 * tariffs and companies, plus the database update, import, export and conversion routines. Each
 * dialog method builds a view, a service or repository and a presenter, then blocks in ShowDialog
 * and turns the result into an int, a bool, a model or a list. Product selection dialogs share
 * LoadProductView and a per-type filter state kept in IniObj.Instance. EnableFilterConfigButtons
 * must seed that state before InitializeFilterConfigButtons reads it, and SaveFilterConfigButtons
 * writes it back afterwards. Accepted selections are attached to a fresh PvDbContext and handed to
 * Save under their IDs; the read-only "Info" views often rebuild the product from Save.DbElements
 * instead of the database.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using AutoMapper;
using QuareTix.Common;
using QuareTix.MeteoSyn;
using QuareTix.MeteoSynApi;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.DB;
using QuareTix.PV.IoC;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.EconomyPVSOL;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.GUI.Forms;
using QuareTix.PV.Main.GUI.UserControls;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.Model.DB;
using QuareTix.PV.Main.Presenter.DBEdit;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.Serialization;
using QuareTix.PV.Main.Updater;
using QuareTix.PV.Serialization;
using QuareTix.PV.ViewModels;
using ConsumptionDbUpdater = QuareTix.PV.DB.ConsumptionDbUpdater;
using Tariff = QuareTix.PV.Contracts.Model.Tariff;

namespace QuareTix.PV.Main.DB
{
    /// <summary>
    /// Passes itself as IDbViewLoader into most presenters and configurations it creates, so a
    /// dialog opened here can open further dialogs through this same object.
    /// </summary>
    public class PVDBViewLoader : IDbViewLoader
    {
        /// <summary>
        /// Re-reads the constraint XML from ConfigInfo.ConstraintsPath on every call, so each
        /// caller gets a manager loaded from the current configuration file.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static IConstraintManager GetConstraintManager()
        {
            var serialiser = new ConstraintSerializer();
            var constraintMgr = serialiser.Load(ConfigInfo.GetConfigXml(ConfigInfo.ConstraintsPath));
            constraintMgr.IsRegistered = true;
            // The IsRegistered value the returned manager carries is the registration flag
            // reported by KsModel for ProgramInfo.DomainPv.
            constraintMgr.IsRegistered = new KsModel(ProgramInfo.DomainPv).IsRegistered;
            return constraintMgr;
        }
        /// <summary>
        /// Shows the production tariff editor for the given view model and returns the DialogResult
        /// cast to int; with the standard enum values, OK gives 1 and Cancel gives 2. The read-only
        /// mode comes from the view model's own IsReadOnly flag.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int EditProductionTarif(ProductionTariffViewModel productionTariffViewModel)
        {
            var formProductionTariff = new FormProductionTariff();
            // The help callback ignores the id it receives and always opens the same fixed help
            // topic; most dialogs in this class wire help the same way.
            formProductionTariff.OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.EinspeiseTarifBearbeiten);
            var countriesPresenter = new CountriesPresenter();
            var presenter = new ProductionTariffPresenter(formProductionTariff, productionTariffViewModel,
                productionTariffViewModel.IsReadOnly, countriesPresenter.GetTranslatedCountries());
            // Intialize must run before ShowDialog so the form is filled before it becomes visible
            // and blocks.
            presenter.Intialize();

            return (int)formProductionTariff.ShowDialog();
        }

        /// <summary>
        /// Copies the first DBVersion row into a view model, so the returned object stays usable
        /// after the context is disposed. The code relies on the table holding at least one row,
        /// because it reads the properties of whatever FirstOrDefault returns.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DbVersionViewModel GetDatabaseVersionInfo()
        {
            using (var dbContext = IoCFactory.Resolve<PvDbContext>())
            {
                DBVersion dbVersion = dbContext.DBVersion.FirstOrDefault();
                var vm = new DbVersionViewModel() { MinorVersion = dbVersion.MinorVersion, Version = dbVersion.Version, UpdatedAt = dbVersion.UpdatedAt };
                return vm;
            }
        }

        #region private const string fields
        /// <summary>
        /// These keys address the inner dictionaries of IniObj.Instance.TransientFeatureDict, which
        /// hold the per-product-type filter flags. demandTarif and calculationTarif serve as the
        /// product-type keys for the two tariff dialogs, in place of a type name.
        /// </summary>
        private const string infoCalculationid = "QuareTix.PVSOLBasic.DB.WithNotAvailable";
        private const string infoCalculationCrc = "QuareTix.PVSOLBasic.DB.CRC";
        private const string demandTarif = "DemandTariff";
        private const string calculationTarif = "productionTariff";
        private const string infoCalculationOnlyUSer = "QuareTix.PVSOLBasic.DB.OnlyUserDefined";
        #endregion

        #region view actions

        /// <summary>
        /// Opens the battery editor for one database product and returns the DialogResult as int.
        /// The BatterieService lives in a using block, so it is disposed only after the modal
        /// dialog has closed and the presenter has stopped using it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int LoadBatterieEditView(bool readOnly, Guid selectedProductID)
        {
            int ret = 0;

            using (BatterieService batService = new BatterieService())
            {
                var userControlAllgDaten = new UserControlDBGrundDaten();
                var formBatEd = new UserControlBatterieEdit();
                // The general-data control is nested inside the battery control before that
                // control is placed on the form; the presenter receives both so it can fill the
                // shared fields and the battery-specific ones.
                formBatEd.AddAllgemeineDatenUC(userControlAllgDaten);

                var form = new FormProductEdit();
                form.OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.BatterieKennwerte);
                form.AddProductUserControl(formBatEd);
                var presenter = new DBBatterieEditPresenter(form, formBatEd, userControlAllgDaten, batService, this, selectedProductID, readOnly);
                presenter.Intialize();
                ret = (int)form.ShowDialog();
            }            
            return ret;
        }

        /// <summary>
        /// Shows a read-only battery editor for a battery used in the project. When Save.DbElements
        /// holds an entry for the battery's ID, the product is rebuilt from that stored XML
        /// element, so the view shows the project's copy rather than the current database row.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void LoadBatterieEditViewInfo(BatterieDb2Calc pvCalcBattery)
        {
            using (var dbContext = IoCFactory.Resolve<PvDbContext>())
            {
                var batService = new BatterieService();
                batService.Context = dbContext;
                var serializer = new DBEntitySerializer();
                if (Save.DbElements.ContainsKey(pvCalcBattery.ID))
                {
                    var xElement = Save.DbElements[pvCalcBattery.ID];
                    var readBattery = serializer.Products_PVBatterieFromXML(xElement);
                    batService.ProductFromProjectFile = readBattery;
                }
                else
                {
                    // Fallback when the project holds no stored element: the battery is looked up
                    // by ID in the database. The code expects the ID to exist, since it calls Load
                    // on the result without a null check.
                    Products_PVBattery readBattery = dbContext.Products.OfType<Products_PVBattery>().FirstOrDefault(p => p.ID.Equals(pvCalcBattery.ID));
                    // Each reference and the capacity-current collection is loaded explicitly
                    // through the open context, so the editor finds the related data on the
                    // product object while the dialog is shown.
                    readBattery.CompanyReference.Load();
                    readBattery.BatteryApplicationsReference.Load();
                    readBattery.BatteryTypesReference.Load();
                    readBattery.BatteryConstructionsReference.Load();
                    readBattery.BatteryFenceConstructionsReference.Load();
                    readBattery.BatteryNormsReference.Load();
                    readBattery.BatterieCapacityCurrentPoints.Load();
                    batService.ProductFromProjectFile = readBattery;
                }
                var grundElemente = new UserControlDBGrundDaten();
                var ucBatEd = new UserControlBatterieEdit();

                ucBatEd.AddAllgemeineDatenUC(grundElemente);

                var form = new FormProductEdit()
                {
                    OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.BatterieKennwerte)
                };
                form.AddProductUserControl(ucBatEd);
                // The last argument is fixed to true, so this path never allows edits, whatever
                // the product's source.
                var batPresenter = new DBBatterieEditPresenter(form, ucBatEd, grundElemente, batService, this, pvCalcBattery.ID, true);
                batPresenter.Intialize();
                form.ShowDialog();
            }
        }

        /// <summary>
        /// Same flow as LoadBatterieEditView for bidirectional battery inverters, except that the
        /// service is created without a using block and no context is assigned here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int LoadBatterieInvEditView(bool readOnly, Guid selectedProductID)
        {
            var batInvService = new BatterieInvService();

            var grundElemente = new UserControlDBGrundDaten();
            var ucBatInvEd = new UserControlBatterieInv();
            ucBatInvEd.AddAllgemeineDatenUC(grundElemente);

            var form = new FormProductEdit()
            {
                OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.WRBatterieInv)
            };
            form.AddProductUserControl(ucBatInvEd);
            var batPresenter = new DBBatterieInvEditPresenter(form, ucBatInvEd, grundElemente, batInvService, this, selectedProductID, readOnly);
            batPresenter.Intialize();

            return (int)form.ShowDialog();
        }

        /// <summary>
        /// Read-only battery inverter view built only from the project's stored element. The ID
        /// must already be a key of Save.DbElements; unlike the battery variant, there is no
        /// database fallback and no ContainsKey check.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int LoadBatterieInvEditViewInfo(BatterieInvDb2Calc inv2Calc)
        {
            using (var dbContext = IoCFactory.Resolve<PvDbContext>())
            {
                var batInvService = new BatterieInvService();
                batInvService.Context = dbContext;
                var xElement = Save.DbElements[inv2Calc.ID];
                var serializer = new DBEntitySerializer();
                var readInv = serializer.Products_PVInvBidirectionalFromXML(xElement);                
                batInvService.ProductFromProjectFile = readInv;
                var grundElemente = new UserControlDBGrundDaten();
                var ucBatInvEd = new UserControlBatterieInv();
                ucBatInvEd.AddAllgemeineDatenUC(grundElemente);

                var form = new FormProductEdit()
                {
                    OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.WRBatterieInv)
                };
                form.AddProductUserControl(ucBatInvEd);
                // The ID passed on is the one of the deserialised product, which matches
                // inv2Calc.ID as long as the stored element was written for that ID.
                var batPresenter = new DBBatterieInvEditPresenter(form, ucBatInvEd, grundElemente, batInvService, this, readInv.ID, true);
                batPresenter.Intialize();

                return (int)form.ShowDialog();
            }
        }

        /// <summary>
        /// Lets the user pick one battery from the database and converts it for calculation. On
        /// Cancel, or when readOnly is true, the result is an empty list and nothing is registered
        /// with Save. On OK with readOnly false, the battery is attached to a new context,
        /// registered with Save and passed through TransferBatteriesForCalculation.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public List<BatterieDb2Calc> LoadBatterieView(bool readOnly, List<Guid> selectedProductIDs, ref bool ok, Func<IProduct, bool> enhancedConstraints)  
        {
            var batteries = new List<Products_PVBattery>();

            var batterieType = typeof(Products_PVBattery).Name;
            // Must run before InitializeFilterConfigButtons: that method reads the per-type
            // entries by key, and this call creates them with false and empty defaults when they
            // are absent.
            EnableFilterConfigButtons(batterieType);
            ProductRepository3<Products_PVBattery> productPepositoryBatterie = ProductRepositoryFactory.GetRepositoryForProductType<Products_PVBattery>();
            // The caller's extra filter goes onto the repository; whether it is null also decides
            // below whether the product view runs in selection mode.
            productPepositoryBatterie.EnhancedConstraints = enhancedConstraints; 
            var dbPresenterConfiguration = new DBProductPresenterConfiguration();
            InitializeFilterConfigButtons(batterieType, dbPresenterConfiguration);
            dbPresenterConfiguration.IConstraintManager = GetConstraintManager();
            dbPresenterConfiguration.IdbViewLoader = this;
            // The IDs in Save.ProductsNotToDeleteList are copied into a fresh list, so the
            // presenter gets its own collection rather than Save's.
            dbPresenterConfiguration.NotToDeleteProductList = new List<Guid>();
            foreach (var prod in Save.ProductsNotToDeleteList)
            {
                dbPresenterConfiguration.NotToDeleteProductList.Add(prod);
            }
            // Only the first ID preselects a product; an empty list leaves SelectedProduct at its
            // default.
            if (selectedProductIDs.Count > 0)
            {
                dbPresenterConfiguration.SelectedProduct = selectedProductIDs.First();
            }
            dbPresenterConfiguration.ProductTypeId = DBProductTypeInfo.PvBatterieId;

            dbPresenterConfiguration.IProductRepository = productPepositoryBatterie;

            if (selectedProductIDs.Count > 0)
            {
                dbPresenterConfiguration.SelectedProduct = selectedProductIDs.First();
            }
            var presenter = new DBProductPresenter<Products_PVBattery>(dbPresenterConfiguration);
            // The bool passed as withProductSelection is true only when the caller supplied
            // enhancedConstraints.
            ok = LoadProductView(presenter, enhancedConstraints != null);
            // The list always holds exactly one element, the presenter's current selection,
            // whether or not the dialog was confirmed.
            var products = new List<IProduct>
                {
                    presenter.SelectedProduct
                };
            // Filter settings are stored back whether the dialog was confirmed or cancelled, so
            // they persist into the next battery dialog.
            SaveFilterConfigButtons(batterieType, dbPresenterConfiguration);
            foreach (var prod in products)
            {
                // The as cast adds null to the list if the selection is not a Products_PVBattery.
                batteries.Add(prod as Products_PVBattery);
            }
            if (ok && !readOnly)      
            {
                using (var dbContext = IoCFactory.Resolve<PvDbContext>())
                {
                    foreach (var battery in batteries)
                    {
                        // Each battery is attached to the new context before it is handed,
                        // together with that context, to Save.AddDbEntryToSaveXmlList under its
                        // own ID.
                        dbContext.Attach(battery);
                        Save.AddDbEntryToSaveXmlList(battery.ID, battery, dbContext);
                    }
                }
                var serService = new BatterieService();
                return serService.TransferBatteriesForCalculation(batteries).ToList();        
            }
            return new List<BatterieDb2Calc>();
        }

        /// <summary>
        /// Multi-selection variant for batteries. The caller's batList becomes the presenter's
        /// SelectionList, so the dialog edits that same list instance. On OK, the configuration's
        /// SelectionList is returned; on Cancel, batList is restored from a snapshot and returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public List<Guid> LoadBatterieWithSelectionList(List<Guid> batList, Func<IProduct, bool> enhancedConstraints)
        {
            var batterieType = typeof(Products_PVBattery).Name;
            EnableFilterConfigButtons(batterieType);

            Guid selectedId;
            
            bool result = false;
            // Snapshot of the incoming IDs, taken before the presenter can change batList, so the
            // cancel branch has something to restore.
            var oldList = new List<Guid>();
            oldList.AddRange(batList);
            ProductRepository3<Products_PVBattery> productPepositoryBatterie = ProductRepositoryFactory.GetRepositoryForProductType<Products_PVBattery>();
            productPepositoryBatterie.EnhancedConstraints = enhancedConstraints;
            var dbPresenterConfiguration = new DBProductPresenterConfiguration();
            // Caps the multi-selection at 50 batteries.
            dbPresenterConfiguration.MaxNoSelectedItems = 50;
            InitializeFilterConfigButtons(batterieType, dbPresenterConfiguration);
            dbPresenterConfiguration.IConstraintManager = GetConstraintManager();
            dbPresenterConfiguration.IConstraintManager.IsRegistered = true;
            dbPresenterConfiguration.IConstraintManager.IsRegistered = new KsModel(ProgramInfo.DomainPv).IsRegistered;
            dbPresenterConfiguration.IProductRepository = productPepositoryBatterie;
            dbPresenterConfiguration.IdbViewLoader = this;
            dbPresenterConfiguration.ProductTypeId = DBProductTypeInfo.PvBatterieId;
            // An empty incoming list preselects nothing and uses Guid.Empty; otherwise its first
            // ID is preselected.
            if (batList.Count == 0)
            {
                selectedId = Guid.Empty;
            }
            else
            {
                selectedId = batList.First();
            }
            dbPresenterConfiguration.SelectedProduct = selectedId;
            dbPresenterConfiguration.ShowSelection = true;
            dbPresenterConfiguration.SelectionList = batList;
            var presenter = new DBProductPresenter<Products_PVBattery>(dbPresenterConfiguration);
            // Shows the selected products as nodes in the product view, which suits a
            // multi-selection.
            presenter.ShowProductSelectionAsNode = true;
            result = this.LoadProductView(presenter, !(enhancedConstraints == null));
            if (result)
            {
                return dbPresenterConfiguration.SelectionList;
            }
            else
            {
                // Restores the caller's list in place: if batList held [A, B] and the dialog
                // changed it to [A, C], Cancel clears it and refills [A, B], so the caller's
                // reference again shows the original IDs.
                batList.Clear();
                batList.AddRange(oldList);
                SaveFilterConfigButtons(batterieType, dbPresenterConfiguration);
                return batList;
            }
        }

        /// <summary>
        /// Read-only display of a demand tariff from the calculation model: the model is mapped to
        /// the edit view model, flagged read-only and shown through EditDemandTarif.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void LoadDemandTarifViewInfo(DemandTariffModel demandTariffModel)
        {
            // The static AutoMapper API is used, so the map is registered globally; creating it
            // right before Map makes this call independent of any earlier registration.
            Mapper.CreateMap<DemandTariffModel, DbDemandTarifEditViewModel>();
            var vm = Mapper.Map<DemandTariffModel, DbDemandTarifEditViewModel>(demandTariffModel);
            if (vm == null)
                return;
            vm.IsReadOnly = true;
            EditDemandTarif(vm);
        }

        /// <summary>
        /// Shows the demand tariff list and returns the chosen tariff as a DemandTariffModel, or
        /// null on Cancel. The context stays open until the end, because both the TariffService and
        /// the Save registration after OK use it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DemandTariffModel LoadDemandTariffView(bool readOnly, Guid selectedTariffid, bool withProductSelection)
        {
            using (var dbContext = IoCFactory.Resolve<PvDbContext>())
            {
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                
                
                var tariffService = new TariffService(dbContext);
                var dbListableItemPresenterConfiguration = new DbListableItemPresenterConfiguration() { FormCaption = Properties.Resources.RS_Bezugstarife };
                // The constant demandTarif, not a type name, keys this dialog's filter state in
                // IniObj.
                string name2 = demandTarif;
                EnableFilterConfigButtons(name2);
                InitializeFilterConfigButtons(demandTarif, dbListableItemPresenterConfiguration);
                // Tariffs that ModelClass.Instance reports as in use are handed over as the
                // not-deletable list.
                dbListableItemPresenterConfiguration.NotDeleteableList = ModelClass.Instance.UsedTariffs();
                var form = new FormListableItem();
                form.OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.ProductDlg);
                var countriesPresenter = new CountriesPresenter();

                // Maps country IDs to translated names for the service; ToDictionary throws if two
                // translated countries share an ID.
                tariffService.TranslatedCountries = countriesPresenter.GetTranslatedCountries().ToDictionary(a => a.ID, a => a.Name);
                // True here selects demand tariffs; LoadProductionTarifView sets it to false for
                // the same service class.
                tariffService.IsDemandTarif = true;

                var dbItemSelectionService = tariffService as IDbItemSelctionService;
                var viewModelPresenter = new DbListableItemPresenter<DbDemandTarifEditViewModel>(form, this,
                                                                                                 dbItemSelectionService,
                                                                                                 dbListableItemPresenterConfiguration,
                                                                                                 selectedTariffid);
                viewModelPresenter.Initialize();
                form.WithProductSelection = withProductSelection;
                // Filter state is saved and the selection is read only after OK; on Cancel the
                // method returns null and leaves the filter entries as they were.
                if (form.ShowDialog() == DialogResult.OK)
                {                   
                    string name1 = demandTarif;
                    SaveFilterConfigButtons(name1, dbListableItemPresenterConfiguration);   
                    // The tariff entity is registered with Save only when the lookup finds it; the
                    // view model is fetched and mapped in either case.
                    Tariff tariff = tariffService.GetTariffById(viewModelPresenter.SelectedItemId);
                    if (tariff != null)
                    {
                        Save.AddDbTariffToSaveXmlList(viewModelPresenter.SelectedItemId, tariff, dbContext);
                    }
                    // The view model is fetched from the selection service by the selected ID and
                    // then mapped to the calculation model, which is the value returned.
                    DbDemandTarifEditViewModel vm = dbItemSelectionService.GetViewModelById(viewModelPresenter.SelectedItemId) as DbDemandTarifEditViewModel;
                    Mapper.CreateMap<DbDemandTarifEditViewModel, DemandTariffModel>();
                    var demandTarifModel = Mapper.Map<DbDemandTarifEditViewModel, DemandTariffModel>(vm);
                    return demandTarifModel;
                }
                return null;
            }
        }

        /// <summary>
        /// Generator editor for one database product; same composition as the battery editor, with
        /// the GeneratorService disposed after the dialog closes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int LoadGeneratorEditView(bool readOnly, Guid selectedProductID)
        {
            using (GeneratorService genService = new GeneratorService())
            {
                var grundElemente = new UserControlDBGrundDaten();
                var ucGenEd = new UserControlGeneratorEdit();
                ucGenEd.AddAllgemeineDatenUC(grundElemente);

                var form = new FormProductEdit()
                {
                    OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.ZusatzgenKennwerte)
                };
                form.AddProductUserControl(ucGenEd);
                var genPresenter = new DBGeneratorEditPresenter(form, ucGenEd, grundElemente, genService, this, selectedProductID, readOnly);
                genPresenter.Intialize();

                return (int)form.ShowDialog();
            }
        }

        /// <summary>
        /// Read-only generator view built from the project's stored element. The ID must be a key
        /// of Save.DbElements, because it is read with the indexer and no fallback exists.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void LoadGeneratorEditViewInfo(GeneratorDb2Calc generatorDb2)
        {
            using (var dbContext = IoCFactory.Resolve<PvDbContext>())
            {
                using (var genService = new GeneratorService())
                {
                    genService.Context = dbContext;
                    var xElement = Save.DbElements[generatorDb2.ID];
                    var serializer = new DBEntitySerializer();
                    genService.ProductFromProjectFile = serializer.Products_GeneratorFromXML(xElement);

                    var grundElemente = new UserControlDBGrundDaten();
                    var ucGen = new UserControlGeneratorEdit();
                    ucGen.AddAllgemeineDatenUC(grundElemente);

                    var form = new FormProductEdit()
                    {
                        OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.ZusatzgenKennwerte)
                    };
                    form.AddProductUserControl(ucGen);
                    var genPresenter = new DBGeneratorEditPresenter(form, ucGen, grundElemente, genService, this, generatorDb2.ID, true);
                    genPresenter.Intialize();

                    form.ShowDialog();
                }
            }
        }

        /// <summary>
        /// Selects one generator and returns it prepared for calculation, or an empty list on
        /// Cancel. The readOnly flag plays no part in this method. On OK the generator's related
        /// data is loaded, it is converted and registered with Save.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public List<GeneratorDb2Calc> LoadGeneratorView(bool readOnly, List<Guid> selectedProductIDs, ref bool ok, Func<IProduct, bool> enhancedConstraints)
        {
            using (GeneratorService genService = new GeneratorService())
            {
                var calcGens = new List<GeneratorDb2Calc>();
                var generatorType = typeof(Products_Generator).Name;
                EnableFilterConfigButtons(generatorType);
                ProductRepository3<Products_Generator> productPepositoryGen = ProductRepositoryFactory.GetRepositoryForProductType<Products_Generator>();
                productPepositoryGen.EnhancedConstraints = enhancedConstraints; 
                var dbPresenterConfiguration = new DBProductPresenterConfiguration();
                InitializeFilterConfigButtons(generatorType, dbPresenterConfiguration);
                dbPresenterConfiguration.IConstraintManager = GetConstraintManager();
                dbPresenterConfiguration.IdbViewLoader = this;
                // Adds to the list the configuration already holds; unlike the battery and PV
                // module paths, no new list is assigned first.
                foreach (var prod in Save.ProductsNotToDeleteList)
                {
                    dbPresenterConfiguration.NotToDeleteProductList.Add(prod);
                }
                dbPresenterConfiguration.ProductTypeId = DBProductTypeInfo.GeneratorId;
                dbPresenterConfiguration.IProductRepository = productPepositoryGen;
                if (selectedProductIDs.Count > 0)
                {
                    dbPresenterConfiguration.SelectedProduct = selectedProductIDs.First();
                }
                var presenter = new DBProductPresenter<Products_Generator>(dbPresenterConfiguration);
                ok = this.LoadProductView(presenter, enhancedConstraints != null);

                var products = new List<IProduct>
                {
                    presenter.SelectedProduct
                };
                // Filter state is written back before the OK check, so it is kept even when the
                // user cancels.
                SaveFilterConfigButtons(generatorType, dbPresenterConfiguration);
                if (!ok)
                {
                    return new List<GeneratorDb2Calc>();
                }
                // Registered once before the loop, so every product in the list maps with the same
                // configuration.
                Mapper.CreateMap<Products_Generator, GeneratorDb2Calc>();
                using (var dbContext = IoCFactory.Resolve<PvDbContext>())
                {
                    foreach (var product in products)
                    {
                        var mappingTarget = product as Products_Generator;
                        // The generator is attached to the new context so its fuel reference, fuel
                        // consumptions and certificates can be loaded through it before mapping.
                        dbContext.Attach(mappingTarget);
                        mappingTarget.FuelsReference.Load();
                        mappingTarget.GeneratorFuelConsumptions.Load();
                        mappingTarget.ProductCertificates.Load();
                        GeneratorDb2Calc item = Mapper.Map<Products_Generator, GeneratorDb2Calc>(mappingTarget);
                        // The mapped object is replaced by the service's calculation object for
                        // the same ID, so the mapping here only supplies the ID used for the
                        // lookup.
                        item = genService.GetGeneratorForCalculation(item.ID);
                        calcGens.Add(item);
                        Save.AddDbEntryToSaveXmlList(product.ID, product, dbContext);
                    }
                }
                return calcGens;
            }
        }
      
        /// <summary>
        /// Multi-selection for grid-connected inverters that reports only whether the dialog was
        /// confirmed. The caller's gridConsList is the presenter's SelectionList and is edited in
        /// place. On Cancel, the filter state is saved and the list is refilled from the snapshot
        /// taken at the start.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool LoadGridConsWithSelectionList(List<Guid> gridConsList, Func<IProduct, bool> enhancedConstraints)
        {
            var gridConType = typeof(Products_PVInvGridConn).Name;
            EnableFilterConfigButtons(gridConType);

            Guid selectedId;
            bool result = false;
            var oldList = new List<Guid>();
            oldList.AddRange(gridConsList);
            ProductRepository3<Products_PVInvGridConn> productPepositoryGridConn = ProductRepositoryFactory.GetRepositoryForProductType<Products_PVInvGridConn>();
            productPepositoryGridConn.EnhancedConstraints = enhancedConstraints; 
            var dbPresenterConfiguration = new DBProductPresenterConfiguration();
            InitializeFilterConfigButtons(gridConType, dbPresenterConfiguration);
            dbPresenterConfiguration.IConstraintManager = GetConstraintManager();
            dbPresenterConfiguration.IProductRepository = productPepositoryGridConn;
            dbPresenterConfiguration.IConstraintManager = GetConstraintManager();
            dbPresenterConfiguration.IdbViewLoader = this;
            dbPresenterConfiguration.ProductTypeId = DBProductTypeInfo.InvGridConId;
            if (gridConsList.Count == 0)
            {
                selectedId = Guid.Empty;
            }
            else
            {
                selectedId = gridConsList.First();
            }
            dbPresenterConfiguration.SelectedProduct = selectedId;            
            dbPresenterConfiguration.ShowSelection = true;
            dbPresenterConfiguration.SelectionList = gridConsList;
            var presenter = new DBProductPresenter<Products_PVInvGridConn>(dbPresenterConfiguration);
            presenter.ShowProductSelectionAsNode = true;
            // The preselected ID is set both in the configuration and on the presenter itself.
            presenter.SelectedProductID = selectedId;

            result = this.LoadProductView(presenter, !(enhancedConstraints == null));            

            if (result )
            {
                return result;
            }
            else
            {
                SaveFilterConfigButtons(gridConType, dbPresenterConfiguration);

                gridConsList.Clear();
                gridConsList.AddRange(oldList);
                return result;
            }
        }

        /// <summary>
        /// Selects one bidirectional battery inverter through LoadInvBatterieView2 and, on OK, maps
        /// it for calculation and registers it with Save. On Cancel the returned list is empty.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public List<BatterieInvDb2Calc> LoadInvBatterieView(bool readOnly, List<Guid> selectedProductIDs, ref bool ok, Func<IProduct, bool> enhancedConstraints)
        {
            var calcInvs = new List<BatterieInvDb2Calc>();
            var products = LoadInvBatterieView2(readOnly, selectedProductIDs, ref ok, enhancedConstraints);
            if (ok)
            {
                // The AutoMapper map is created before the loop, so all products in the list use
                // the same registration.
                Mapper.CreateMap<Products_PVInvBidirectional, BatterieInvDb2Calc>();

                foreach (var product in products)
                {
                    var mappingTarget = product as Products_PVInvBidirectional;
                    BatterieInvDb2Calc item = Mapper.Map<Products_PVInvBidirectional, BatterieInvDb2Calc>(mappingTarget);
                    calcInvs.Add(item);
                    // The efficiency list is cleared first so it holds only the pairs built below,
                    // whatever the mapping left in it. Each stored point becomes one pair: points
                    // (0.1, 0.9) and (0.5, 0.95) yield two tuples, with EtaX as Value1 and EtaY as
                    // Value2.
                    item.EfficiencyCalc1.Clear();
                    foreach (var point in mappingTarget.InvBiDirectEfficiencyPoints)
                    {
                        // Value is read from both nullable coordinates, so every efficiency point
                        // must carry both EtaX and EtaY.
                        item.EfficiencyCalc1.Add(new TupelViewModel<double, double>() { Value1 = point.EtaX.Value, Value2 = point.EtaY.Value });
                    }

                    // Each product gets its own context, used to attach it and pass it to Save.
                    using (var dbContext = IoCFactory.Resolve<PvDbContext>())
                    {
                        dbContext.Attach(product as Products_PVInvBidirectional);
                        Save.AddDbEntryToSaveXmlList(product.ID, product as Products_PVInvBidirectional, dbContext);
                    }
                }
            }
            return calcInvs;
        }

        /// <summary>
        /// Runs the selection dialog for bidirectional battery inverters and returns a one-element
        /// list with the presenter's selection. The list is returned whether or not the dialog was
        /// confirmed, so callers must check ok.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public List<IProduct> LoadInvBatterieView2(bool readOnly, List<Guid> selectedProductIDs, ref bool ok, Func<IProduct, bool> enhancedConstraints)
        {
            var batteryType = typeof(Products_PVInvBidirectional).Name;
            EnableFilterConfigButtons(batteryType);
            ProductRepository3<Products_PVInvBidirectional> productPepositoryBatterie = ProductRepositoryFactory.GetRepositoryForProductType<Products_PVInvBidirectional>();
            productPepositoryBatterie.EnhancedConstraints = enhancedConstraints;
            var dbPresenterConfiguration = new DBProductPresenterConfiguration();
            InitializeFilterConfigButtons(batteryType, dbPresenterConfiguration);

            dbPresenterConfiguration.IConstraintManager = GetConstraintManager();
            InitializeFilterConfigButtons(batteryType, dbPresenterConfiguration);
            dbPresenterConfiguration.IdbViewLoader = this;
            dbPresenterConfiguration.NotToDeleteProductList = new List<Guid>();
            // Here the protected products are the battery inverters used by the project's
            // clusters, not Save.ProductsNotToDeleteList; one ID is added per cluster, so an
            // inverter shared by two clusters appears twice.
            foreach (var clusterModel in ModelClass.Instance.Clusterkonfiguration.Clusters)
            {
                dbPresenterConfiguration.NotToDeleteProductList.Add(clusterModel.BattWechselrichter.Parameter.ID);
            }
            dbPresenterConfiguration.ProductTypeId = DBProductTypeInfo.PvInvBidirectionalId;
            dbPresenterConfiguration.IProductRepository = productPepositoryBatterie;
            if (selectedProductIDs.Count > 0)
            {
                dbPresenterConfiguration.SelectedProduct = selectedProductIDs.First();
            }
            var presenter = new DBProductPresenter<Products_PVInvBidirectional>(dbPresenterConfiguration);
            ok = LoadProductView(presenter, enhancedConstraints != null);
            var products = new List<IProduct>
                {
                    presenter.SelectedProduct
                };
            SaveFilterConfigButtons(batteryType, dbPresenterConfiguration);
            return products;
        }

        /// <summary>
        /// Editor for one grid-connected inverter from the database; returns the DialogResult as
        /// int after the service is disposed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int LoadInvGridEditView(bool readOnly, Guid selectedProductID)
        {
            using (InverterGridConService invGridService = new InverterGridConService())
            {
                var grundElemente = new UserControlDBGrundDaten();
                var ucInvEd = new UserControlInverterGridConEdit();
                ucInvEd.AddAllgemeineDatenUC(grundElemente);

                var form = new FormProductEdit()
                {
                    OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.WRkennwerte)
                };
                form.AddProductUserControl(ucInvEd);
                var invPresenter = new DBInverterGridConEditPresenter(form, ucInvEd, grundElemente, invGridService, this, selectedProductID, readOnly);
                invPresenter.Intialize();

                return (int)form.ShowDialog();
            }
        }

        /// <summary>
        /// Read-only editor for an inverter entity the caller already holds; unlike the battery and
        /// generator variants, nothing is read from Save.DbElements.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int LoadInvGridEditViewInfo(Products_PVInvGridConn invGridConn)
        {
            using (var dbContext = IoCFactory.Resolve<PvDbContext>())
            {
                using (var invGridService = new InverterGridConService())
                {
                    invGridService.Context = dbContext;
                    invGridService.ProductFromProjectFile = invGridConn;
                    var grundElemente = new UserControlDBGrundDaten();
                    var ucInvEd = new UserControlInverterGridConEdit();
                    ucInvEd.AddAllgemeineDatenUC(grundElemente);

                    var form = new FormProductEdit()
                    {
                        OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.WRkennwerte)
                    };
                    form.AddProductUserControl(ucInvEd);
                    var invPresenter = new DBInverterGridConEditPresenter(form, ucInvEd, grundElemente, invGridService, this, invGridConn.ID, true);
                    invPresenter.Intialize();

                    return (int)form.ShowDialog();
                }
            }
        }

        /// <summary>
        /// PV module editor with a wait cursor while the form is built. The finally block restores
        /// the default cursor even when construction or the dialog throws.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int LoadPVModuleEditView(bool readOnly, Guid selectedProductID)
        {
            try
            {
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                using (PvModuleService pvModuleService = new PvModuleService())
                {
                    var grundElemente = new UserControlDBGrundDaten();
                    var ucPvModuleEd = new UserControlPVModuleEdit();
                    ucPvModuleEd.AddAllgemeineDatenUC(grundElemente);
                    // TabID is read once into a local, so the help callback opens the topic the
                    // control reported when the form was built, not one read later.
                    var tabId = ucPvModuleEd.TabID;
                    var form = new FormProductEdit()
                    {
                        OnShowHelp = id => new ConfigController().ShowHelp(tabId)
                    };
                    form.AddProductUserControl(ucPvModuleEd);
                    DbPvModuleEditPresenter pvModulePresenter = new DbPvModuleEditPresenter(form, ucPvModuleEd,
                                                                                              grundElemente, pvModuleService,
                                                                                              this, selectedProductID, readOnly);
                    pvModulePresenter.Intialize();
                    return (int)form.ShowDialog();
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }

        }

        /// <summary>
        /// Read-only PV module editor for a module object the caller already holds, with a context
        /// assigned to the service for the dialog's lifetime.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void LoadPVModuleEditViewInfo(Products_PVModule pvModule)
        {
            using (var dbContext = IoCFactory.Resolve<PvDbContext>())
            {
                using (PvModuleService pvModuleService = new PvModuleService())
                {
                    pvModuleService.Context = dbContext;
                    pvModuleService.ProductFromProjectFile = pvModule;
                    var grundElemente = new UserControlDBGrundDaten();
                    var ucPvModuleEd = new UserControlPVModuleEdit();
                    ucPvModuleEd.AddAllgemeineDatenUC(grundElemente);
                    var form = new FormProductEdit()
                    {
                        OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.Modulkennwerte)
                    };
                    form.AddProductUserControl(ucPvModuleEd);
                    DbPvModuleEditPresenter pvModulePresenter = new DbPvModuleEditPresenter(form, ucPvModuleEd, grundElemente, pvModuleService, this, pvModule.ID, true);
                    pvModulePresenter.Intialize();

                    form.ShowDialog();
                }
            }
        }

        /// <summary>
        /// Production tariff counterpart of LoadDemandTariffView: it uses the calculationTarif
        /// filter key, sets IsDemandTarif to false and returns a mapped ProductionTariffModel on
        /// OK, or null on Cancel.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ProductionTariffModel LoadProductionTarifView(bool readOnly, Guid selectedTariffID, bool withProductSelection)
        {
            using (var dbContext = IoCFactory.Resolve<PvDbContext>())
            {
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                var form = new FormListableItem();
                form.OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.ProductDlg);

                var dbListableItemPresenterConfiguration = new DbListableItemPresenterConfiguration() { FormCaption = Properties.Resources.RS_Einspeisetarife };
                string name1 = calculationTarif;
                EnableFilterConfigButtons(name1);
                InitializeFilterConfigButtons(calculationTarif, dbListableItemPresenterConfiguration);
                dbListableItemPresenterConfiguration.NotDeleteableList = ModelClass.Instance.UsedTariffs();
                var tariffService = new TariffService(dbContext);
                var countriesPresenter = new CountriesPresenter();
                tariffService.TranslatedCountries = countriesPresenter.GetTranslatedCountries().ToDictionary(a => a.ID, a => a.Name); 
              
                tariffService.IsDemandTarif = false;

                var dbItemSelectionService = tariffService as IDbItemSelctionService;

                var viewModelPresenter = new DbListableItemPresenter<ProductionTariffViewModel>(form, this, dbItemSelectionService, dbListableItemPresenterConfiguration, selectedTariffID);
                viewModelPresenter.Initialize();
                form.WithProductSelection = withProductSelection;
                if (form.ShowDialog() == DialogResult.OK)
                {
                    string name2 = calculationTarif;
                    SaveFilterConfigButtons(name2, dbListableItemPresenterConfiguration);                    
                    Tariff tariff = tariffService.GetTariffById(viewModelPresenter.SelectedItemId);
                    if (tariff != null)
                    {
                        Save.AddDbTariffToSaveXmlList(viewModelPresenter.SelectedItemId, tariff, dbContext);
                    }
                    ProductionTariffViewModel vm = dbItemSelectionService.GetViewModelById(viewModelPresenter.SelectedItemId) as ProductionTariffViewModel;
                    Mapper.CreateMap<ProductionTariffViewModel, ProductionTariffModel>();
                    var calcTarif = Mapper.Map<ProductionTariffViewModel, ProductionTariffModel>(vm);
                    return calcTarif;
                }
                return null;
            }
        }

        /// <summary>
        /// Maps the calculation model back to a view model, marks it read-only and opens the
        /// editor; when the mapping yields null, nothing is shown.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void LoadProductionTariffEditViewInfo(ProductionTariffModel productionTariffModel)
        {
            Mapper.CreateMap<ProductionTariffModel, ProductionTariffViewModel>();
            var vm = Mapper.Map<ProductionTariffModel, ProductionTariffViewModel>(productionTariffModel);
            if (vm == null)
            {
                return;
            }
            vm.IsReadOnly = true;
            EditProductionTarif(vm);
        }

        /// <summary>
        /// Updates the user product database from the database in the config folder by way of a
        /// temporary copy. Any exception is shown as a message box and not passed on.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void UpdateDBFromConfigFolder()
        {
            try
            {
                // The inner finally restores the cursor before the outer catch runs, so the error
                // message appears with the default cursor.
                try
                {
                    Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                    string path = Path.Combine(ConfigInfo.TempDir, "PV_Main_ProductAndPublicData.sdf");
                    string filename = ConfigInfo.DbUserPath;
                    // Overwrites any earlier temporary copy; the updater is given this copy as its
                    // source rather than ConfigInfo.DbConfigPath itself.
                    File.Copy(ConfigInfo.DbConfigPath, path, true);
                    var updater = new SqlCeUpdater(path, filename, null);
                    updater.DoUpdate();
                }
                finally
                {
                    Cursor.Current = Cursors.Default;
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
            }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void UpdateMeteoSynDb()
        {
            // Initializes the meteo database through a fresh API object, passing false as its only
            // argument.
            var meteoSynApi = new QuareTix.MeteoSynApi.MeteoSynApi();
            meteoSynApi.InitializeDatabase(false);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void UpdateConsumptionDb()
        {
            // Runs the consumption database updater from the configured source path into the
            // user's consumption database path.
            var consumptionDbUpdater = new ConsumptionDbUpdater(ConfigInfo.DbConsumptionConfigPath, ConfigInfo.DbUserPathConsumption, null, null);
            consumptionDbUpdater.DoUpdate();
        }

        /// <summary>
        /// Checks whether the program and databases are current and, when they are not, runs the
        /// update with a progress window. Messages raised by the updater are shown in one simple
        /// dialog. The database context it creates is always disposed, also on the early return for
        /// an up-to-date state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void UpdateProgramAndDB(bool isStartUp)
        {
            AlsavexEventHandler mHandler = (x, ea) =>
            {
                // Aggregate throws on an empty sequence, so the dialog is built only when at least
                // one message arrived. Messages "a" and "b" are joined as "a, b".
                if (ea.Messages.Count > 0)
                {
                    FormSimpleMessage simple = new FormSimpleMessage();
                    simple.Text = Properties.Resources.RS_Internetupdate;
                    simple.SetMessages(ea.Messages.Aggregate((a, b) => a + ", " + b));
                    simple.ShowDialog();
                }
            };
            PvDbContext updateContext = null;
            try
            {
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                // The context is created inside the initializer and also stored in updateContext,
                // so the finally block can dispose it.
                IAlsavexDataBase alsavexDataBase = new EntitiesAdapter()
                {
                    Context = updateContext = IoCFactory.Resolve<PvDbContext>()
                };

                var updPresenter = new UpdatePresenter(mHandler, alsavexDataBase, GetConstraintManager(), isStartUp)
                {
                    ProgramName = ProgramInfo.ProductName,
                    DBVersion = ProgramInfo.DbVersion,
                    TempDir = ConfigInfo.TempDir
                };

                if (updPresenter.IsAlreadyUptodate())
                {
                    return;
                }
                // A progress window is created only when an update will run.
                updPresenter.iDBUpdateProgress = GetProgressView();
                updPresenter.UpdateReleaseAndDB();
            }
            finally
            {
                Cursor.Current = Cursors.Default;
                if (updateContext != null)
                {
                    updateContext.Dispose();
                }
            }
        }
        /// <summary>
        /// Asynchronous variant of UpdateProgramAndDB that returns right after starting the check.
        /// The up-to-date check runs as a task; the update and the disposal of the context run in a
        /// continuation on the synchronization context captured when this method is called.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void _UpdateProgramAndDB(bool isStartUp)
        {
            AlsavexEventHandler mHandler = (x, ea) =>
            {
                if (ea.Messages.Count > 0)
                {
                    FormSimpleMessage simple = new FormSimpleMessage();
                    simple.Text = Properties.Resources.RS_Internetupdate;
                    simple.SetMessages(ea.Messages.Aggregate((a, b) => a + ", " + b));
                    simple.ShowDialog();
                }
            };

            PvDbContext updateContext = IoCFactory.Resolve<PvDbContext>();
            IAlsavexDataBase alsavexDataBase = new EntitiesAdapter()
            {
                Context = updateContext
            };

            var upd = new UpdatePresenter(mHandler, alsavexDataBase, GetConstraintManager(), isStartUp)
            {
                ProgramName = ProgramInfo.ProductName,
                DBVersion = ProgramInfo.DbVersion,
                TempDir = ConfigInfo.TempDir
            };
            bool doUpdate = false;
            // doUpdate is captured by both lambdas; the continuation starts only after this task
            // ends, so it reads the value the check wrote.
            Task task = new Task(() => 
                {
                    doUpdate = !upd.IsAlreadyUptodate();
            });
            // The continuation runs whether the check succeeded or failed; after a failure
            // doUpdate stays false, so only the context is disposed.
            // FromCurrentSynchronizationContext requires a synchronization context on the calling
            // thread, such as the UI thread.
            Task task1 = task.ContinueWith((antecedant) =>
                {
                    try
                    {
                        if (doUpdate)
                        {
                            upd.iDBUpdateProgress = GetProgressView();
                            upd.UpdateReleaseAndDB();
                        }
                    }
                    finally
                    {
                        updateContext.Dispose();
                    }
                },
            TaskScheduler.FromCurrentSynchronizationContext());
            // The continuation is registered before Start, so it cannot miss the antecedent's
            // completion.
            task.Start();
        }

        #endregion

        #region view methods

        /// <summary>
        /// Dispatches a list item's view model to its editor by runtime type. Demand tariffs are
        /// checked first, then production tariffs. Any other type returns 1, which equals
        /// DialogResult.OK cast to int, without opening a dialog.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int EditDbItem(object viewModel)
        {
            const int okResult = 1;
            if (viewModel is DbDemandTarifEditViewModel)
            {
                return EditDemandTarif(viewModel as DbDemandTarifEditViewModel);
            }
            else if (viewModel is ProductionTariffViewModel)
            {
                return EditProductionTarif(viewModel as ProductionTariffViewModel);
            }
            return okResult;
        }

        /// <summary>
        /// Opens the demand tariff editor; the presenter gets the view model, form, loader, the
        /// view model's IsReadOnly flag and the translated countries. Returns the DialogResult cast
        /// to int.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int EditDemandTarif(DbDemandTarifEditViewModel demandTariffViewModel)
        {
            var formDemand = new FormDemandTariff();
            formDemand.OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.BezugsTarifBearbeiten);
            var countriesPresenter = new CountriesPresenter();
            var presenter = new DbDemandTariffEditPresenter(demandTariffViewModel, formDemand, this,
                demandTariffViewModel.IsReadOnly, countriesPresenter.GetTranslatedCountries());
            return (int)formDemand.ShowDialog();
        }

        /// <summary>
        /// Edits a DbListEditViewModel through its presenter; callers read the changed Items and
        /// SelectedId from the same object afterwards, as EditCompanies does.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void EditListsElements(DbListEditViewModel dbListEditViewModel)
        {
            var form1 = new FormDbListEdit();
            var presenter = new DBListEditPresenter(form1, dbListEditViewModel);
            presenter.Initialize();
            form1.ShowDialog();
        }

        /// <summary>
        /// Presenter and view reference each other: the view is constructed with the presenter,
        /// then the presenter gets the view before the dialog opens.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void ExportDb()
        {
            var presnter = new DBExportPresenter();
            var view = new Export.DBExportView(presnter);
            presnter.IDBExportView = view;
           
            view.ShowDialog();
        }
        
        /// <summary>
        /// Sets up the import presenter entirely through properties; the view must be assigned
        /// before Init runs, and Init before the dialog is shown.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void ImportDb()
        {
            var updateProgress = GetProgressView();
            var dbVersionChecker = new DbVersionChecker() { Version = ProgramInfo.DbVersion };

            var presenter = new DBImport.DBImportPresenter
            {
                IFeaturesManager = FeatureSettings.Inst,
                IDBVersionChecker = dbVersionChecker,
                IDbViewLoader = this,
                IConstraintManager = GetConstraintManager(),
                DefaultDir = ConfigInfo.UserDir,
                IDBUpdateProgress = updateProgress
            };
            var importView = new DbImportView(presenter);
            presenter.View = importView;
            presenter.Init();
            importView.ShowDialog();
        }
        
        /// <summary>
        /// Returns at once when IniObj.Instance.FormerDbFilesImported is set; otherwise runs the
        /// presenter's ConvertDataSets with the two user database paths.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void ConvertDb31To35()
        {
            if (IniObj.Instance.FormerDbFilesImported)
            {
                return;
            }
            FormUpdateProgress dbUpdateprogress = new FormUpdateProgress(
                new List<string> { Properties.Resources.RS_Produktbeschreibung, "Meteo DB" },
                4, ColorsPV.Instance.StripedTableAndBackgroundStatusPanel, ColorsPV.Instance.Selection);

            var pres = new DbConvert31To35Presenter(ConfigInfo.DbUserPath, ConfigInfo.DbUserPath31, null);
            pres.ConvertDataSets();
        }

        /// <summary>
        /// Selects one grid-connected inverter and returns a one-element list with the selection,
        /// confirmed or not; callers check ok. Only on OK is the inverter attached, its related
        /// collections loaded and the entity registered with Save.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public List<IProduct> LoadInvGridView(bool readOnly, List<Guid> selectedProductIDs, ref bool ok, Func<IProduct, bool> enhancedConstraints)
        {
            var batteryType = typeof(Products_PVInvGridConn).Name;
            EnableFilterConfigButtons(batteryType);
            ProductRepository3<Products_PVInvGridConn> productPepositoryBatterie = ProductRepositoryFactory.GetRepositoryForProductType<Products_PVInvGridConn>();
            productPepositoryBatterie.EnhancedConstraints = enhancedConstraints; 
            var dbPresenterConfiguration = new DBProductPresenterConfiguration();
            InitializeFilterConfigButtons(batteryType, dbPresenterConfiguration);
            dbPresenterConfiguration.IConstraintManager = GetConstraintManager();
            InitializeFilterConfigButtons(batteryType, dbPresenterConfiguration);
            dbPresenterConfiguration.IdbViewLoader = this;
            foreach (var prod in Save.ProductsNotToDeleteList)
            {
                dbPresenterConfiguration.NotToDeleteProductList.Add(prod);
            }
            if (selectedProductIDs.Count > 0)
            {
                dbPresenterConfiguration.SelectedProduct = selectedProductIDs.First();
            }
            dbPresenterConfiguration.ProductTypeId = DBProductTypeInfo.InvGridConId;
            dbPresenterConfiguration.IProductRepository = productPepositoryBatterie;

            var presenter = new DBProductPresenter<Products_PVInvGridConn>(dbPresenterConfiguration);
            ok =this.LoadProductView(presenter, !(enhancedConstraints==null));

            var products = new List<IProduct>
                {
                    presenter.SelectedProduct
                };
            SaveFilterConfigButtons(batteryType, dbPresenterConfiguration);
            if (ok)
            {
                using (var dbContext = IoCFactory.Resolve<PvDbContext>())
                {
                    dbContext.Attach(presenter.SelectedProduct as Products_PVInvGridConn);
                    // IsLoaded guards each Load, so collections already filled are not queried
                    // again.
                    if (!(presenter.SelectedProduct as Products_PVInvGridConn).InvEfficiencyPoints.IsLoaded)
                    {
                        (presenter.SelectedProduct as Products_PVInvGridConn).InvEfficiencyPoints.Load();
                    }
                    if (!(presenter.SelectedProduct as Products_PVInvGridConn).InvMPP.IsLoaded)
                    {
                        (presenter.SelectedProduct as Products_PVInvGridConn).InvMPP.Load();
                    }
                    
                    Save.AddDbEntryToSaveXmlList(presenter.SelectedProduct.ID, presenter.SelectedProduct, dbContext);
                }
            }
            return products;
        }

        /// <summary>
        /// Quick PV module selection in a host form. On OK the module is looked up again by the
        /// selected ID in a fresh context and registered with Save, and that fresh entity is
        /// returned; on Cancel the result is null.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public IProduct LoadPvModuleViewPremium(Guid selectedProductID)
        {
            try
            {
                var ucFastSel = new UserControlDbFastSelection();
                var selector = new ProductService2();

                var presenter = new DbFastSelectionPresenter(ucFastSel, selector, this , DBProductTypeInfo.PvModuleId, selectedProductID, null);                
                var hostForm = new FormUcHost();
                hostForm.OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.DbFastSelction);
                hostForm.NoHelpButton(true);
                // The presenter is initialized before the control is added to the host form.
                presenter.Initialize();
                hostForm.Text = Properties.Resources.RS_PVModule;
                hostForm.AddUserControl(ucFastSel);

                if (hostForm.ShowDialog() == DialogResult.OK)
                {
                    using (var dbContext = IoCFactory.Resolve<PvDbContext>())
                    {
                        PvModuleService pvModuleService = new PvModuleService();
                        pvModuleService.Context = dbContext;

                        var moduleTmp = pvModuleService.GetPvModuleFromId(presenter.SelectedProductId );
                        Save.AddDbEntryToSaveXmlList(moduleTmp.ID, moduleTmp, dbContext);
                        return moduleTmp;
                    }
                }
                return null;
            }
            catch (Exception)
            {
                
                throw;
            }
        }  

        /// <summary>
        /// Handles only the PV module type, through the selection dialog in read-only mode with
        /// product selection on; the ok flag is discarded and every other type ID yields null.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public IProduct LoadSelectionViewFromProductType(Guid productypeId, Guid selectedProductId)
        {
            bool dummyOk = false;
            if (productypeId.Equals(DBProductTypeInfo.PvModuleId))
            {
                return LoadPVModuleView(true, selectedProductId, ref  dummyOk, true);
            }
            return null;
        }

        /// <summary>
        /// Full PV module selection dialog. It returns presenter.SelectedProduct in every case, so
        /// callers must check ok to tell a confirmed choice from Cancel. Only on OK is the module
        /// attached to a fresh context and registered with Save.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public IProduct LoadPVModuleView(bool readOnly, Guid selectedProductID, ref bool ok, bool withProductSelection)
        {
            try
            {
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;

                var pvModuleType = typeof(Products_PVModule).Name;
                EnableFilterConfigButtons(pvModuleType);
                // Copies Save.ProductsNotToDeleteList into a new list for the presenter; unlike
                // the other product types, no enhanced constraints are set on this repository.
                var notToDeleteProductList = new List<Guid>();
                foreach (var prod in Save.ProductsNotToDeleteList)
                {
                    notToDeleteProductList.Add(prod);
                }
                ProductRepository3<Products_PVModule> productPepositoryPVModule = ProductRepositoryFactory.GetRepositoryForProductType<Products_PVModule>();
                var dbPresenterConfiguration = new DBProductPresenterConfiguration();
                InitializeFilterConfigButtons(pvModuleType, dbPresenterConfiguration);
                dbPresenterConfiguration.IConstraintManager = GetConstraintManager();
                dbPresenterConfiguration.IProductRepository = productPepositoryPVModule;
                dbPresenterConfiguration.IdbViewLoader = this;
                dbPresenterConfiguration.NotToDeleteProductList = notToDeleteProductList;
                dbPresenterConfiguration.ProductTypeId = DBProductTypeInfo.PvModuleId;
                dbPresenterConfiguration.SelectedProduct = selectedProductID;
                var presenter = new DBProductPresenter<Products_PVModule>(dbPresenterConfiguration);

                presenter.SelectedProductID= selectedProductID;
                ok = LoadProductView(presenter, withProductSelection);

                SaveFilterConfigButtons(pvModuleType, dbPresenterConfiguration);

                if (ok)
                {
                    using (var dbContext = IoCFactory.Resolve<PvDbContext>())
                    {
                        dbContext.Attach(presenter.SelectedProduct as Products_PVModule);
                        Save.AddDbEntryToSaveXmlList(presenter.SelectedProduct.ID, presenter.SelectedProduct, dbContext);
                    }
                }
                return presenter.SelectedProduct;
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Creates a new update progress window on each call, captioned with the five sections
        /// listed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private FormUpdateProgress GetProgressView()
        {
            var progress = new FormUpdateProgress(
                new List<string> { Properties.Resources.RS_Produkttyp, Properties.Resources.RS_Unternehmen, Properties.Resources.RS_Produktbeschreibung, "Meteo DB", "PVGIS DB" },
                4, ColorsPV.Instance.StripedTableAndBackgroundStatusPanel, ColorsPV.Instance.Selection);
            return progress;
        }

        /// <summary>
        /// Embeds a battery system quick-selection control in the host and returns its presenter.
        /// When the user picks another system, the callback loads it by ID in its own service and
        /// passes it to notifyModulChanging, if one was given.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DbFastSelectionPresenter FastSelectionBatSystems(Control host, Guid selectedId, Action<Products_PVBatterieSystem> notifyModulChanging)
        {
            Action<Guid> onAnotherTypeSelected = z =>
            {
                using (var service = new BatterySystemService())
                {
                    var newSelection = service.GetBatterySystemFromId(z);
                    if(notifyModulChanging!=null)
                    {
                        notifyModulChanging(newSelection);
                    }
                }
            };
            var ucFastSel = new UserControlDbFastSelection();
            ucFastSel.pictureBoxInfo.Visible = false;
            ucFastSel.buttonExtendedSelection.Visible = false;
            // The control's Name is the key that RemoveByKey uses on the next call, so calling
            // this again replaces the earlier control instead of stacking a second one.
            ucFastSel.Name = "UserControlBatSystemSelection";
            var selector = new ProductService2();
            var presenter = new DbFastSelectionPresenter(ucFastSel, selector, this, DBProductTypeInfo.PvBatterieSystemId, selectedId, onAnotherTypeSelected);            
            host.Controls.RemoveByKey("UserControlBatSystemSelection");
            host.Controls.Add(ucFastSel);
            host.Dock = DockStyle.Fill;            
            ucFastSel.Dock = DockStyle.Fill;
            presenter.Initialize();
            return presenter;
        }

        /// <summary>
        /// PV module counterpart of FastSelectionBatSystems. It reads selectedPvmodule.ID, so the
        /// module passed in must not be null; the host's own docking is left unchanged here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DbFastSelectionPresenter FastSelectionPvModule(Control host, Products_PVModule selectedPvmodule, Action<Products_PVModule> notifyModulChanging)
        {
            Action<Guid> onAnotherTypeSelected = z =>
            {
                using (var service = new PvModuleService())
                {
                    var newSelection = service.GetPvModuleFromId(z);
                    if (notifyModulChanging != null)
                    {
                        notifyModulChanging(newSelection);
                    }
                }
            };
            var ucFastSel = new UserControlDbFastSelection();
            ucFastSel.Name = "UserControlModuleSelection";
            var selector = new ProductService2();
            var presenter = new DbFastSelectionPresenter(ucFastSel, selector, this, DBProductTypeInfo.PvModuleId, selectedPvmodule.ID, onAnotherTypeSelected);
            host.Controls.RemoveByKey("UserControlModuleSelection");
            host.Controls.Add(ucFastSel);            
            ucFastSel.Dock = DockStyle.Fill;
            presenter.Initialize();
            return presenter;
        }

        /// <summary>
        /// Opens the editor that matches the product type ID and returns its DialogResult as int;
        /// an unknown type returns 0 without showing anything, which equals DialogResult.None.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int LoadProductEditView(Guid ProductTypeId, Guid productID, bool readOnly, bool isNewProduct)
        {
            if (ProductTypeId.Equals(DBProductTypeInfo.PvModuleId))
            {
                return LoadPVModuleEditView(readOnly, productID);
            }
            if (ProductTypeId.Equals(DBProductTypeInfo.InvGridConId))
            {
                return LoadInvGridEditView(readOnly, productID);
            }
            if (ProductTypeId.Equals(DBProductTypeInfo.PvInvBidirectionalId))
            {
                return LoadBatterieInvEditView(readOnly, productID);
            }
            if (ProductTypeId.Equals(DBProductTypeInfo.PvBatterieId))
            {
                return LoadBatterieEditView(readOnly, productID);
            }
            if (ProductTypeId.Equals(DBProductTypeInfo.GeneratorId))
            {
                return LoadGeneratorEditView(readOnly, productID);
            }
            return 0;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public MeteoFastSelectionPresenter MeteoFastSelection(Control host, Func<Guid> onOnShowExtendedSelection, Action<Location> notifyOnChanging, string selectedFileName)
        {
            var ucFastSel = new UserControlMeteoFastSelection();
            // Clears every control from the host, not only an earlier meteo selection, before
            // adding the new one.
            host.Controls.Clear();
            host.Controls.Add(ucFastSel);

            var presenter = new MeteoFastSelectionPresenter(ucFastSel, onOnShowExtendedSelection, notifyOnChanging, selectedFileName);
            presenter.Initialize();
            return presenter;
        }

        /// <summary>
        /// Lets the user edit the company list and writes the outcome to the database. Companies
        /// appear sorted by name. Built-in ones, where IsUserDefined is false, are read-only, and
        /// only companies without products may be deleted. Returns all companies as ID to name
        /// after saving and passes back the selection through selectedId.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public Dictionary<Guid, string> EditCompanies(ref Guid selectedId)
        {
            var viewModel = new DbListEditViewModel();
            viewModel.SelectedId = selectedId;
            viewModel.Text = Properties.Resources.RS_Unternehmen;
            using (var dbContext = IoCFactory.Resolve<PvDbContext>())
            {
                List<Company> companySet = dbContext.CompanySet.OrderBy(c => c.Name).ToList();
                foreach (Company c in companySet)
                {
                    // IsUserDefined.Value is read for every company, so the column must hold a
                    // value on each row.
                    viewModel.Items.Add
                        (
                        new DbListEditViewModelItem
                            {
                                Id = c.ID,
                                IsReadOnly = !c.IsUserDefined.Value,
                                CanDelete = c.Products.Count == 0,
                                Name = c.Name
                            }
                        );
                }
                EditListsElements(viewModel);
                // Companies no longer in the edited list were deleted in the dialog, which allows
                // it only for those without products.
                foreach (Company c in companySet)
                {
                    // Example: the database holds A "Alpha" and B "Beta", and the dialog returns A
                    // "Alfa" plus a new item N "New"; then B is deleted here, N is inserted below
                    // and A is renamed.
                    if (viewModel.Items.FirstOrDefault(item => item.Id.Equals(c.ID)) == null)
                    {
                        dbContext.CompanySet.DeleteObject(c);
                    }
                }
                foreach (var item in viewModel.Items)
                {
                    // Items are matched to the original companies by ID, so a new item keeps the
                    // ID the dialog gave it.
                    var foundMatch = companySet.FirstOrDefault(c => c.ID.Equals(item.Id));
                    if (foundMatch == null)
                    {
                        var userDefCompany = new Company()
                        {
                            ID = item.Id,
                            IsUserDefined = true,
                            UpdatedAt = DateTime.Now,
                            UpdatedBy = Environment.UserName,
                            Name = item.Name,
                            CreatedAt = DateTime.Now,
                            CreatedBy = Environment.UserName
                        };
                        dbContext.AddToCompanySet(userDefCompany);
                    }
                    else if (!foundMatch.Name.Equals(item.Name)) 
                    {
                        foundMatch.Name = item.Name;
                        foundMatch.UpdatedAt = DateTime.Now;
                        foundMatch.UpdatedBy = Environment.UserName;
                    }
                }
                // All deletions, inserts and renames are saved in one SaveChanges call, before the
                // sorted company dictionary is read back.
                dbContext.SaveChanges();
                // The selection chosen in the dialog is passed back to the caller through the ref
                // parameter.
                selectedId = viewModel.SelectedId;
                return dbContext.CompanySet.OrderBy(c => c.Name).ToDictionary(a => a.ID, a => a.Name);                
            }
        }

        /// <summary>
        /// Inserts a user-defined company with a new GUID, saves it at once and returns that GUID.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public Guid AddCompany(string company)
        {
            Guid id = Guid.NewGuid();
            using (var dbContext = IoCFactory.Resolve<PvDbContext>())
            {
                var userDefCompany = new Company()
                {
                    ID = id,
                    IsUserDefined = true,
                    UpdatedAt = DateTime.Now,
                    UpdatedBy = Environment.UserName,
                    Name = company,
                    CreatedAt = DateTime.Now,
                    CreatedBy = Environment.UserName
                };
                dbContext.AddToCompanySet(userDefCompany);
                dbContext.SaveChanges();
            }
            return id;
        }

        /// <summary>
        /// Shows the product form modally and returns true only when it closes with OK. The
        /// presenter's Initialize is deferred to the form's Shown event, so data loading starts
        /// once the dialog is on screen, under a wait cursor. The presenter gets the form as its
        /// view before ShowDialog, so Initialize can use it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private bool LoadProductView(IProductPresenter iProductPresenter, bool withProductSelection)
        {
            bool returnValue = false;
            EventHandler localShownHandler = (x, y) =>
                {
                    try
                    {
                        Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                        iProductPresenter.Initialize();
                    }
                    finally
                    {
                        Cursor.Current = Cursors.Default;
                    }
                };
            using (var form = new FormProduct(iProductPresenter))
            {
                form.Shown += localShownHandler;
                form.OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.ProductDlg);

                iProductPresenter.IProductView = form;
                form.WithProductSelection = withProductSelection;
                returnValue = form.ShowDialog() == DialogResult.OK;
            }
            return returnValue;
        }

        /// <summary>
        /// Copies the stored CRC, user-defined and not-available flags and the visible column list
        /// for one product type into the configuration. The entries must exist, which
        /// EnableFilterConfigButtons ensures.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void InitializeFilterConfigButtons(string productName, DbPresenterConfiguration dbPresenterConfiguration)
        {
            dbPresenterConfiguration.CrcSelected = IniObj.Instance.TransientFeatureDict[productName][infoCalculationCrc];
            dbPresenterConfiguration.VisibleColumnList = IniObj.Instance.ChoosedDbCharacteristic[productName];
            dbPresenterConfiguration.UserDefinedSelected = IniObj.Instance.TransientFeatureDict[productName][infoCalculationOnlyUSer];
            dbPresenterConfiguration.WithNotAvailableSelected = IniObj.Instance.TransientFeatureDict[productName][infoCalculationid];
        }

        /// <summary>
        /// Writes the four filter values from the product configuration back into IniObj under the
        /// same product type key, so the next dialog for that type starts with them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SaveFilterConfigButtons(string productName, DBProductPresenterConfiguration dbPresenterConfiguration)
        {
            IniObj.Instance.TransientFeatureDict[productName][infoCalculationCrc] = dbPresenterConfiguration.CrcSelected;
            IniObj.Instance.TransientFeatureDict[productName][infoCalculationOnlyUSer] = dbPresenterConfiguration.UserDefinedSelected;
            IniObj.Instance.TransientFeatureDict[productName][infoCalculationid] = dbPresenterConfiguration.WithNotAvailableSelected;
            IniObj.Instance.ChoosedDbCharacteristic[productName] = dbPresenterConfiguration.VisibleColumnList;
        }

        /// <summary>
        /// List-dialog counterpart: stores the visible columns and the user-defined and
        /// not-available flags; this configuration carries no CRC value, so the CRC entry keeps
        /// what it had.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SaveFilterConfigButtons(string productName, DbListableItemPresenterConfiguration dbPresenterConfiguration)
        {
            IniObj.Instance.ChoosedDbCharacteristic[productName] = dbPresenterConfiguration.VisibleColumns;
            IniObj.Instance.TransientFeatureDict[productName][infoCalculationOnlyUSer] = dbPresenterConfiguration.OnlyUserDefinedDataSets;
            IniObj.Instance.TransientFeatureDict[productName][infoCalculationid] = dbPresenterConfiguration.WithNotAvailableDataSets;    
        }

        /// <summary>
        /// Loads the visible columns and the user-defined and not-available flags for a list dialog
        /// from IniObj; the keys must have been seeded by EnableFilterConfigButtons.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void InitializeFilterConfigButtons(string productName, DbListableItemPresenterConfiguration dbPresenterConfiguration)
        {
            dbPresenterConfiguration.VisibleColumns = IniObj.Instance.ChoosedDbCharacteristic[productName];
            dbPresenterConfiguration.OnlyUserDefinedDataSets = IniObj.Instance.TransientFeatureDict[productName][infoCalculationOnlyUSer];
            dbPresenterConfiguration.WithNotAvailableDataSets = IniObj.Instance.TransientFeatureDict[productName][infoCalculationid];
        }

        /// <summary>
        /// Seeds default filter state for a product type when it has none: all three flags false
        /// and an empty column list. Existing entries are left as they are, so choices saved by an
        /// earlier dialog survive. For batteries the key is typeof(Products_PVBattery).Name, that
        /// is "Products_PVBattery".
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void EnableFilterConfigButtons(string productType)
         { 
             var availabilty = new Dictionary<string, bool>();
             if (!IniObj.Instance.TransientFeatureDict.ContainsKey(productType))
             {
                 availabilty.Add(infoCalculationOnlyUSer, false);
                 availabilty.Add(infoCalculationCrc, false);
                 availabilty.Add(infoCalculationid, false);          
                 IniObj.Instance.TransientFeatureDict.Add(productType, availabilty);
             }
             if (!IniObj.Instance.ChoosedDbCharacteristic.ContainsKey(productType))
             {
                 IniObj.Instance.ChoosedDbCharacteristic.Add(productType, new List<Guid>());
             }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void ShowInverterGridConnWithFilter()
        {
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;

            var dbListableItemPresenterConfiguration = new DbListableItemPresenterConfiguration() { FormCaption = "asdas" };
            string name = "ddddd";
            EnableFilterConfigButtons(name);
            InitializeFilterConfigButtons("ddddd", dbListableItemPresenterConfiguration);
            dbListableItemPresenterConfiguration.NotDeleteableList = new List<Guid>();
            var form = new FormListableItem_();
            form.OnShowHelp = id => new ConfigController().ShowHelp(HelpIDs.ProductDlg);

            var tariffService = new PvModuleService_();

            var dbItemSelectionService = tariffService as IDbItemSelctionService;

            var viewModelPresenter = new DbListableItemPresenter_<DbDemandTarifEditViewModel>(form, this, dbItemSelectionService, dbListableItemPresenterConfiguration, DBProductTypeInfo.PvModuleId);
            viewModelPresenter.Initialize();
            form.WithProductSelection = true;
            if (form.ShowDialog() == DialogResult.OK)
            {
                SaveFilterConfigButtons(name, dbListableItemPresenterConfiguration);

                DbDemandTarifEditViewModel vm = dbItemSelectionService.GetViewModelById(viewModelPresenter.SelectedItemId) as DbDemandTarifEditViewModel;              
            }
        }

        /// <summary>
        /// Shows the favourites configuration for one product type and returns true when it closes
        /// with OK; the finally block restores the default cursor whatever the outcome.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool ConfigureFavorites(Guid productTypeId)
        {
            try
            { 
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                var view = new FormConfigureFavorites();
                var presenter = new DbConfigureFavoritesPresenter(view, productTypeId);
                presenter.Initialize();
                return view.ShowDialog() == DialogResult.OK;
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        #endregion view metods
    }
}
