/*
 * Copies product-catalogue data from an external database file into the database behind the shared
 * Context. Import sends .mdb files to an Access importer and .sdf files to ReadDatabase.
 * ReadDatabase opens a second context on the file, checks its version through an optional checker,
 * then processes companies, five product kinds, utility companies, states, tariffs and the version
 * row in a fixed order. For each source row the code either moves the entity and its child rows
 * from the file context into Context as Added, or applies the source's scalar values to the stored
 * row, replaces its child rows and re-points its references. Progress events go to an optional
 * handler, one per new entry. Context must be assigned before any instance method that reads it is
 * called.
 */
namespace QuareTix.PV.DB
{
    using QuareTix.PV.Contracts;
    using QuareTix.PV.Contracts.Model;
    using QuareTix.PV.DB.Version20;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.Common;
    using System.Data.EntityClient;
    using System.Data.Objects;
    using System.Data.Objects.DataClasses;
    using System.Linq;

    /// <summary>
    /// The ProductViewEntities adapter
    /// </summary>
    public class EntitiesAdapter : IAlsavexDataBase
    {
        /// <summary>
        /// Backing field for GetInstance; it stays null until the first call and then holds the one
        /// instance that call created.
        /// </summary>
        private static EntitiesAdapter _instance;

        /// <summary>
        /// Gets or sets the context.
        /// </summary>
        /// <value>
        /// The context.
        /// </value>
        public PvDbContext Context { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntitiesAdapter" /> class.
        /// </summary>
        public EntitiesAdapter()
            : base()
        {
        }

        /// <summary>
        /// Gets the current instance.
        /// </summary>
        private static EntitiesAdapter GetInstance()
        {
            // Creates the instance on the first call, and later calls return the same object. The
            // adapter built here has no Context, so one must be assigned before calling methods
            // that read it.
            if (_instance == null)
            {
                _instance = new EntitiesAdapter();
            }
            return _instance;
        }

        /// <summary>
        /// Gets the Db version.
        /// </summary>
        public string GetDBVersion()
        {
            // The version string is fixed and reads neither Context nor any database row;
            // GetLastUpdateDate and UpdateDBVersion work with the DBVersion table instead.
            return "3.0";
        }

        /// <summary>
        /// Gets the newest entry.
        /// </summary>
        public DateTime GetNewestEntry()
        {
            // Delegates to the main context, so Context must be assigned first; with a null
            // Context this line throws NullReferenceException.
            return Context.GetNewestEntry();
        }

        /// <summary>
        /// Imports the new database provided in the file.
        /// </summary>
        /// <param name="fileName">Name of the file.</param>
        /// <param name="includeUserDS">if set to <c>true</c> [include user DS].</param>
        /// <param name="alsavex_UpdateEventHandler">The alsavex_ update event handler.</param>
        /// <param name="iDBVersionChecker">The db version checker.</param>
        public bool Import(string fileName, bool includeUserDS, AlsavexUpdateEventHandler alsavex_UpdateEventHandler, IDBVersionChecker iDBVersionChecker)
        {
            // Both tests are substring checks on the whole name, not extension comparisons, and
            // they are independent. A name containing both '.mdb' and '.sdf' runs both branches,
            // and a name containing neither changes nothing.
            if (fileName.Contains(".mdb"))
            {
                // The converter registration runs on every .mdb import, before the Access importer
                // is built. includeUserDS and iDBVersionChecker are not used in this branch; the
                // importer writes into the same Context that the .sdf path fills.
                Converter.RegisterTypeConverter<Version, VersionConverter>();
                var import = new AccessImporter30(Context, fileName);
                import.ImportFromAccess(false, alsavex_UpdateEventHandler);
            }

            if (fileName.Contains(".sdf"))
            {
                // Any exception from ReadDatabase, such as a rejected version or a failed save,
                // passes straight out of Import.
                ReadDatabase(fileName, includeUserDS, alsavex_UpdateEventHandler, iDBVersionChecker);
            }
            // Every path that finishes returns true, including names that matched neither branch,
            // so failures show up only as exceptions.
            return true;
        }

        /// <summary>
        /// Imports the only the UserDS provided in the file.
        /// </summary>
        public bool ImportOnlyUserDS(string FileName, ref string errorString)
        {
            return true;
        }

        /// <summary>
        /// Updates the original product.
        /// </summary>
        /// <param name="localProdContext">The local prod context.</param>
        /// <param name="currentNewProduct">The current new product.</param>
        private void UpdateOriginalProduct(PvDbContext localProdContext, QuareTix.PV.Contracts.Model.Product currentNewProduct)
        {
            // Load runs on each collection and on the company reference without an IsLoaded check,
            // so each call queries again. currentNewProduct still belongs to localProdContext
            // here, so the rows come from the file. After the child loops, the product's own
            // scalar values are applied to the stored product, while the product object itself
            // stays attached to the file context.
            currentNewProduct.ExclusiveAvailableProducts.Load();
            currentNewProduct.ProductCertificates.Load();
            currentNewProduct.NotAvailableProducts.Load();
            currentNewProduct.LocalizedProductNames.Load();
            currentNewProduct.CompanyReference.Load();

            // cachedObject only receives the out value of TryGetObjectByKey; the loops use just
            // the returned bool.
            object cachedObject=null;
            // TryGetObjectByKey looks in Context's cache and then in its store. A hit means the
            // row already exists in the main database, so its scalar values are overwritten from
            // the source entity. A miss moves the source entity out of the file context into
            // Context as Added, which SaveChanges turns into an insert.
            foreach (LocalizedProductName localizedProductName in currentNewProduct.LocalizedProductNames.ToArray())
            {
                if(Context.TryGetObjectByKey(localizedProductName.EntityKey, out cachedObject))
                {
                        ((ObjectSet<LocalizedProductName>)Context.LocalizedProductNameSet).ApplyCurrentValues(localizedProductName);
                }
                else
                {
                    // An entity can be tracked by only one ObjectContext, so it is detached from
                    // the file context before Attach. Attach leaves it Unchanged, and the explicit
                    // change to Added is what makes SaveChanges insert it.
                    localProdContext.LocalizedProductNameSet.Detach(localizedProductName);
                    Context.LocalizedProductNameSet.Attach(localizedProductName);
                    Context.ObjectStateManager.ChangeObjectState(localizedProductName, EntityState.Added);
                }
            }
            // Certificates, not-available and exclusive-available entries follow the same rule as
            // names: known keys get their values applied, unknown keys are moved over as new rows.
            // Rows stored in the main database but absent from the file are left in place.
            foreach (ProductCertificate prodCert in currentNewProduct.ProductCertificates.ToArray())
            {
                if (Context.TryGetObjectByKey(prodCert.EntityKey, out cachedObject))
                {
                    ((ObjectSet<ProductCertificate>)Context.ProductCertificateSet).ApplyCurrentValues(prodCert);
                }
                else
                {
                    localProdContext.ProductCertificateSet.Detach(prodCert);
                    Context.ProductCertificateSet.Attach(prodCert);
                    Context.ObjectStateManager.ChangeObjectState(prodCert, EntityState.Added);
                }
            }
            foreach (NotAvailableProduct notAvailProd in currentNewProduct.NotAvailableProducts.ToArray())
            {
                if (Context.TryGetObjectByKey(notAvailProd.EntityKey, out cachedObject))
                {
                    ((ObjectSet<NotAvailableProduct>)Context.NotAvailableProductSet).ApplyCurrentValues(notAvailProd);
                }
                else
                {
                    localProdContext.NotAvailableProductSet.Detach(notAvailProd);
                    Context.NotAvailableProductSet.Attach(notAvailProd);
                    Context.ObjectStateManager.ChangeObjectState(notAvailProd, EntityState.Added);
                }
            }
            foreach (ExclusiveAvailableProduct exclAvailProd in currentNewProduct.ExclusiveAvailableProducts.ToArray())
            {
                if (Context.TryGetObjectByKey(exclAvailProd.EntityKey, out cachedObject))
                {
                    ((ObjectSet<ExclusiveAvailableProduct>)Context.ExclusiveAvailableProductSet).ApplyCurrentValues(exclAvailProd);
                }
                else
                {
                    localProdContext.ExclusiveAvailableProductSet.Detach(exclAvailProd);
                    Context.ExclusiveAvailableProductSet.Attach(exclAvailProd);
                    Context.ObjectStateManager.ChangeObjectState(exclAvailProd, EntityState.Added);
                }
            }
            foreach (LocalizedProductName localizedProductName in currentNewProduct.LocalizedProductNames.ToArray())
            {
                if (Context.TryGetObjectByKey(localizedProductName.EntityKey, out cachedObject))
                {
                    ((ObjectSet<LocalizedProductName>)Context.LocalizedProductNameSet).ApplyCurrentValues(localizedProductName);
                }
                else
                {
                    localProdContext.LocalizedProductNameSet.Detach(localizedProductName);
                    Context.LocalizedProductNameSet.Attach(localizedProductName);
                    Context.ObjectStateManager.ChangeObjectState(localizedProductName, EntityState.Added);
                }
            }

            ((ObjectSet<QuareTix.PV.Contracts.Model.Product>)Context.Products).ApplyCurrentValues(currentNewProduct);
        }

        /// <summary>
        /// Adds a product that does not yet exist in the main database.
        /// </summary>
        /// <param name="localProdContext">The local prod context.</param>
        /// <param name="newProduct">The new product.</param>
        private void AddNewProduct(PvDbContext localProdContext, QuareTix.PV.Contracts.Model.Product newProduct)
        {
            // Each collection is loaded only if it is not loaded yet, so collections already
            // filled by Include in ReadDatabase are not queried again. CompanyReference is not
            // loaded here. The new row points to its company by key, and UpdateCompanies has
            // already saved every company from the file before any product step.
            if (!newProduct.ExclusiveAvailableProducts.IsLoaded)
            {
                newProduct.ExclusiveAvailableProducts.Load();
            }
            if (!newProduct.ProductCertificates.IsLoaded)
            {
                newProduct.ProductCertificates.Load();
            }
            if (!newProduct.NotAvailableProducts.IsLoaded)
            {
                newProduct.NotAvailableProducts.Load();
            }
            if (!newProduct.LocalizedProductNames.IsLoaded)
            {
                newProduct.LocalizedProductNames.Load();
            }

            // Each child is detached from the file context, attached to Context and marked Added
            // so SaveChanges inserts it. The loop walks a copied array rather than the live
            // collection while entities move between contexts.
            foreach (ProductCertificate prodCert in newProduct.ProductCertificates.ToArray())
            {
                localProdContext.ProductCertificateSet.Detach(prodCert);
                Context.ProductCertificateSet.Attach(prodCert);
                Context.ObjectStateManager.ChangeObjectState(prodCert, EntityState.Added);
            }
            foreach (ExclusiveAvailableProduct exclAvailProd in newProduct.ExclusiveAvailableProducts.ToArray())
            {
                localProdContext.ExclusiveAvailableProductSet.Detach(exclAvailProd);
                Context.ExclusiveAvailableProductSet.Attach(exclAvailProd);
                Context.ObjectStateManager.ChangeObjectState(exclAvailProd, EntityState.Added);
            }
            foreach (LocalizedProductName localizedProductName in newProduct.LocalizedProductNames.ToArray())
            {
                localProdContext.LocalizedProductNameSet.Detach(localizedProductName);
                Context.LocalizedProductNameSet.Attach(localizedProductName);
                Context.ObjectStateManager.ChangeObjectState(localizedProductName, EntityState.Added);
            }
            foreach (NotAvailableProduct notAvailProd in newProduct.NotAvailableProducts.ToArray())
            {
                localProdContext.NotAvailableProductSet.Detach(notAvailProd);
                Context.NotAvailableProductSet.Attach(notAvailProd);
                Context.ObjectStateManager.ChangeObjectState(notAvailProd, EntityState.Added);
            }

            // The product moves after its children and is inserted by the caller's later
            // SaveChanges. From here on Context tracks it, not localProdContext.
            localProdContext.Products.Detach(newProduct);
            Context.Products.Attach(newProduct);
            Context.ObjectStateManager.ChangeObjectState(newProduct, EntityState.Added);
        }

        /// <summary>
        /// Merges the localized product names.
        /// </summary>
        /// <param name="targetProduct">The target product.</param>
        /// <param name="sourceProduct">The source product.</param>
        private void MergeLocalizedProductNames(QuareTix.PV.Contracts.Model.Product targetProduct, QuareTix.PV.Contracts.Model.Product sourceProduct)
        {
            // This is a snapshot of the source's collection, so adding a name to the target does
            // not change the collection the loop enumerates.
            var names = sourceProduct.LocalizedProductNames.Select(name => name).ToArray();
            foreach (var localizedName in names)
            {
                // Names are matched by ID against the target product. A match has its scalar
                // values applied to the tracked copy; a name with no match is added to the target.
                var existingName = targetProduct.LocalizedProductNames.FirstOrDefault(x => x.ID.Equals(localizedName.ID));
                // ApplyCurrentValues finds the tracked entity by the source name's key and throws
                // InvalidOperationException if Context tracks none with that key.
                if (existingName == null)
                {
                    targetProduct.LocalizedProductNames.Add(localizedName);
                }
                else
                {
                    ((ObjectSet<LocalizedProductName>)Context.LocalizedProductNameSet).ApplyCurrentValues(localizedName);
                }
            }
        }

        /// <summary>
        /// Creates the database context.
        /// </summary>
        /// <param name="prodContext">The prod context.</param>
        /// <param name="sdfFileName">Name of the SDF file.</param>
        private void CreateDatabaseContext(ref PvDbContext prodContext, string sdfFileName)
        {
            // For a file name such as C:\data\pv.sdf the store connection string becomes Data
            // Source='C:\data\pv.sdf'; the single quotes keep paths with spaces in one value.
            string ConnectionString = string.Format("Data Source='{0}'", sdfFileName);
            // The entity connection string combines the compact provider, the EfModel metadata
            // resources from any loaded assembly, and the store connection string.
            EntityConnectionStringBuilder entityBuilder = new EntityConnectionStringBuilder()
            {
                //Provider property	- specifies the data provider invariant name for the underlying data source, e.g. "System.Data.SqlClient"
                Provider = "System.Data.SqlServerCe.3.5",

                //Metadata property	- the model to be used, e.g. "res://*/ProductModel.csdl|res://*/ProductModel.ssdl|res://*/ProductModel.msl"
                Metadata = "res://*/EfModel.csdl|res://*/EfModel.ssdl|res://*/EfModel.msl",

                //ProviderConnectionString property	- the underlying data source connection string
                ProviderConnectionString = ConnectionString
            };

            // The new context is handed back through the ref parameter. This lets ReadDatabase
            // declare its variable before the try block and dispose it in finally, so that caller
            // owns the context.
            prodContext = new PvDbContext(entityBuilder.ToString());
        }

        /// <summary>
        /// Reads the file
        /// </summary>
        /// <param name="sdfFileName">Name of the SDF file.</param>
        /// <param name="includeUserDS">if set to <c>true</c> [include user DS].</param>
        /// <param name="alsavex_UpdateEventHandler">The alsavex_ update event handler.</param>
        /// <param name="iDBVersionChecker">The db version checker.</param>
        private void ReadDatabase(string sdfFileName, bool includeUserDS, AlsavexUpdateEventHandler alsavex_UpdateEventHandler,IDBVersionChecker iDBVersionChecker)
        {
            // A null checker skips the version check. A checker that rejects the file throws
            // before any context is opened, so nothing is read or written.
            if (iDBVersionChecker != null)
            {
                if (!iDBVersionChecker.DbHasAllowedVersion(sdfFileName))
                {
                    throw new Exception(Properties.Resource.RS_FalscheDatenbankversion);
                }
            }

            // Declared outside try so that finally can dispose it; it stays null if
            // CreateDatabaseContext throws, and the null check in finally covers that case.
            PvDbContext localProdContext = null;
            try
            {
                CreateDatabaseContext(ref localProdContext, sdfFileName);

                // Companies are copied and saved first, so every company in the file exists in the
                // main database before any product that points to a company by key is added or
                // re-pointed.
                UpdateCompanies(localProdContext, alsavex_UpdateEventHandler);

                // --------------------------------------------------------------------------
                // retrieve all Modules 
                var newestModuleTypeDate = Context.GetNewestProductType<Products_PVModule>();
                // Non-user-defined modules are taken only if their UpdatedAt is strictly later
                // than the newest module date already stored. If the stored newest is T, a source
                // row at exactly T is skipped and a row one second later is imported. Company and
                // PV_CellType are included because UpdateModules reads their names and keys, and
                // the company-name order sets the order of progress events.
                var query = localProdContext.Products.OfType<Products_PVModule>().Include(a => a.Company)
                                                     .Include(a => a.PV_CellType)
                                                     .Where(p => p.UpdatedAt > newestModuleTypeDate && p.IsUserDefined == false)
                                                     .Select(p => p)
                                                     .OrderBy(p => p.Company.Name);


                // Each Update call ends with SaveChanges, so the dated module batch is committed
                // before the user-defined batch is read.
                UpdateModules(localProdContext, alsavex_UpdateEventHandler, query);

                // User-defined modules have no date filter: on each import, every one in the file
                // is either added or has its values applied again.
                query = localProdContext.Products.OfType<Products_PVModule>().Include(a => a.Company)
                                                      .Include(a => a.PV_CellType)
                                                      .Where(p => p.IsUserDefined == true)
                                                      .Select(p => p)
                                                      .OrderBy(p => p.Company.Name);


                UpdateModules(localProdContext, alsavex_UpdateEventHandler, query);


                // --------------------------------------------------------------------------
                // retrieve all Grid Conns 
                var newestPvInvTypeDate = Context.GetNewestProductType<Products_PVInvGridConn>();
                // Grid-connected inverters use the same strict date cut-off against their own
                // newest stored date. InvEfficiencyPoints and InvMPP are included because
                // UpdateGridConns moves or replaces both collections.
                var query3 = localProdContext.Products.OfType<Products_PVInvGridConn>().Include(a => a.Company)
                                                                                       .Include(prod => prod.InvEfficiencyPoints)
                                                                                       .Include(prod => prod.InvMPP)
                                                                                       .Where(p => p.UpdatedAt > newestPvInvTypeDate && p.IsUserDefined == false)
                                                                                       .Select(p => p)
                                                                                       .OrderBy(p => p.Company.Name);

                UpdateGridConns(localProdContext, alsavex_UpdateEventHandler, query3);

                // As with modules, user-defined inverters are taken whatever their date.
                query3 = localProdContext.Products.OfType<Products_PVInvGridConn>().Include(a => a.Company)
                                                               .Include(prod => prod.InvEfficiencyPoints)
                                                               .Include(prod => prod.InvMPP)
                                                               .Where(p => p.IsUserDefined == true)
                                                               .Select(p => p)
                                                               .OrderBy(p => p.Company.Name);

                UpdateGridConns(localProdContext, alsavex_UpdateEventHandler, query3);

                // --------------------------------------------------------------------------
                // retrieve all batteries
                var newestPvBatteryTypeDate = Context.GetNewestProductType<Products_PVBattery>();
                // Batteries include their capacity points, the company and five lookup references;
                // the lookups are re-pointed by key when a battery already exists. The query has
                // no OrderBy, so UpdatePvBatteries takes a plain IQueryable.
                var batteryQuery = localProdContext.Products.OfType<Products_PVBattery>().Include(prod => prod.BatterieCapacityCurrentPoints)
                                                                                          .Include(prod => prod.BatteryApplications)
                                                                                          .Include(prod => prod.BatteryConstructions)
                                                                                          .Include(prod => prod.BatteryNorms)
                                                                                          .Include(prod => prod.BatteryTypes)
                                                                                          .Include(prod => prod.BatteryFenceConstructions)
                                                                                          .Include(prod => prod.Company)
                                                                                          .Where(p => p.UpdatedAt > newestPvBatteryTypeDate && p.IsUserDefined == false)
                                                                                          .Select(p => p);

                UpdatePvBatteries(localProdContext, alsavex_UpdateEventHandler, batteryQuery);

                batteryQuery = localProdContext.Products.OfType<Products_PVBattery>().Include(prod => prod.BatterieCapacityCurrentPoints)
                                                                            .Include(prod => prod.BatteryApplications)
                                                                            .Include(prod => prod.BatteryConstructions)
                                                                            .Include(prod => prod.BatteryNorms)
                                                                            .Include(prod => prod.BatteryTypes)
                                                                            .Include(prod => prod.BatteryFenceConstructions)
                                                                            .Include(prod => prod.Company)
                                                                            .Where(p => p.IsUserDefined == true)
                                                                            .Select(p => p);

                UpdatePvBatteries(localProdContext, alsavex_UpdateEventHandler, batteryQuery);


                // --------------------------------------------------------------------------
                // retrieve all generators 
                var newestGeneratorTypeDate = Context.GetNewestProductType<Products_Generator>();
                // Generators include fuels, company and fuel consumptions; the consumptions are
                // the child rows that UpdateGenerators moves or replaces.
                var generatorQuery = localProdContext.Products.OfType<Products_Generator>().Include(prod => prod.Fuels)
                                                                                           .Include(prod => prod.Company)
                                                                                            .Include(prod => prod.GeneratorFuelConsumptions)
                                                                                           .Where(p => p.UpdatedAt > newestGeneratorTypeDate && p.IsUserDefined == false)
                                                                                           .Select(p => p);

                UpdateGenerators(localProdContext, alsavex_UpdateEventHandler, generatorQuery);

                generatorQuery = localProdContext.Products.OfType<Products_Generator>().Include(prod => prod.Fuels)
                                                                     .Include(prod => prod.Company)
                                                                     .Include(prod => prod.GeneratorFuelConsumptions)
                                                                     .Where(p => p.IsUserDefined == true)
                                                                     .Select(p => p);

                UpdateGenerators(localProdContext, alsavex_UpdateEventHandler, generatorQuery);

                // --------------------------------------------------------------------------
                // retrieve all battery inverters
                var newestPvInvBidirectionalTypeDate = Context.GetNewestProductType<Products_PVInvBidirectional>();
                // Battery inverters include only their bidirectional efficiency points, the child
                // rows that UpdateInvBidirectionals moves or replaces.
                var invbidirectionalQuery = localProdContext.Products.OfType<Products_PVInvBidirectional>()
                                                                        .Include(prod => prod.InvBiDirectEfficiencyPoints)
                                                                        .Where(p => p.UpdatedAt > newestPvInvBidirectionalTypeDate && p.IsUserDefined == false)
                                                                        .Select(p => p);

                UpdateInvBidirectionals(localProdContext, alsavex_UpdateEventHandler, invbidirectionalQuery);

                invbidirectionalQuery = localProdContext.Products.OfType<Products_PVInvBidirectional>()
                                                        .Include(prod => prod.InvBiDirectEfficiencyPoints)
                                                                        .Where(p => p.IsUserDefined == true)
                                                                        .Select(p => p);

                UpdateInvBidirectionals(localProdContext, alsavex_UpdateEventHandler, invbidirectionalQuery);

                // --------------------------------------------------------------------------
                // Update Tariffs table
                UpdateUtilityCompanies(localProdContext, alsavex_UpdateEventHandler);
                // UpdateUtilityCompanies and UpdateStates only stage changes in Context without
                // saving. Those inserts and updates are written by the next SaveChanges, which is
                // the first one inside UpdateTariffs, or the one in UpdateDBVersion if the file
                // holds no tariffs.
                UpdateStates(localProdContext, alsavex_UpdateEventHandler);
                // Tariffs come with State, Country, TariffConcepts and UtilityCompany loaded,
                // because the new-tariff message reads State.Name and the update branch copies the
                // State, Country and utility-company keys. Tariffs are handled after utility
                // companies and states, so those rows are already staged when tariffs refer to
                // them.
                UpdateTariffs(localProdContext, alsavex_UpdateEventHandler, localProdContext.Tariffs.
                                                                       Include(a => a.State).
                                                                       Include(a => a.Country).
                                                                       Include(a => a.TariffConcepts).
                                                                       Include(tr => tr.UtilityCompany).
                                                                       Include("UtilityCompany")
                              );

                // --------------------------------------------------------------------------
                // Update DBVersion table
                UpdateDBVersion(localProdContext);

            }
            finally
            {
                // Disposing the file context releases the .sdf file whether the import finished or
                // threw. Entities already moved into Context are no longer tracked by the file
                // context and are not affected.
                if (localProdContext != null)
                {
                    localProdContext.Dispose();
                }
            }

        }

        /// <summary>
        /// Upserts utility companies by ID from the file into Context. A missing one is rebuilt
        /// through the generated factory rather than moved across, so only the copied fields carry
        /// over and CreatedBy becomes the name of the user running the process. An existing one
        /// gets the file's scalar values applied. Nothing is saved here.
        /// </summary>
        private void UpdateUtilityCompanies(PvDbContext localProdContext, AlsavexUpdateEventHandler alsavex_UpdateEventHandler)
        {
            var utilityCompanies = from util in localProdContext.UtilityCompanies
                                   select util;
            // ToList reads all of the file's utility companies first, so the loop works on a fixed
            // list while Context is queried inside it.
            foreach (var item in utilityCompanies.ToList())
            {
                var id = item.ID;

                var localMainCompany = (from company in Context.UtilityCompanies
                                        where company.ID.Equals(item.ID)
                                        select company).FirstOrDefault();

                // A null result means the main database holds no utility company with this ID.
                if (localMainCompany == null)
                {
                    var productTypeId = DBProductTypeInfo.UtilityCompanyId;
                    // The event for a utility company carries its name and the new-entry resource
                    // text as messages. It has no product ID, and the utility company's own ID
                    // goes in the company ID.
                    SendMessage(ProductTypeInfo._Evu, item.Name, Properties.Resource.RS_NeuerEintrag, alsavex_UpdateEventHandler, productTypeId, Guid.Empty, item.ID);
                    var evu = UtilityCompany.CreateUtilityCompany(item.ID, item.CountryID, item.Name, item.UpdatedAt, item.CreatedAt);
                    evu.Name = item.Name;
                    evu.CreatedBy = Environment.UserName;
                    evu.IsUserDefined = item.IsUserDefined;
                    Context.UtilityCompanies.AddObject(evu);
                }
                else
                {
                    ((ObjectSet<UtilityCompany>)Context.UtilityCompanies).ApplyCurrentValues(item);
                }
            }
        }

        /// <summary>
        /// Runs one module query against Context. A module whose ID Context lacks is reported and
        /// moved over with its children, and a known one is updated in place. The file query is
        /// enumerated lazily while Context is read and written inside the loop, and all staged
        /// changes are saved once after it.
        /// </summary>
        private void UpdateModules(PvDbContext localProdContext, AlsavexUpdateEventHandler alsavex_UpdateEventHandler, IOrderedQueryable<Products_PVModule> pvModules)
        {
            var productTypeId = DBProductTypeInfo.PvModuleId;
            foreach (var item in pvModules)
            {
                // HasProduct checks the ID within the module type. It runs before SendMessage, so
                // only additions are reported.
                if (!Context.HasProduct<Products_PVModule>(item.ID))
                {
                    SendMessage(ProductTypeInfo._PVModuleType, item.Company.Name, item.Name, alsavex_UpdateEventHandler, productTypeId, item.ID, item.Company.ID);
                    AddNewProduct(localProdContext, item);
                }
                else
                {
                    // For an existing module, UpdateOriginalProduct copies the scalars and shared
                    // child rows. The stored module is then fetched from Context so its company
                    // and cell-type references can be set to the keys of the file's related rows,
                    // which makes the foreign keys match the source.
                    UpdateOriginalProduct(localProdContext, item);
                    var currentStoredModule = (from prod in Context.Products.OfType<Products_PVModule>()
                                               where prod.ID.Equals(item.ID)
                                               select prod).FirstOrDefault();
                    // Setting EntityKey on an EntityReference changes which row the relationship
                    // points to without loading that row. item.Company and item.PV_CellType are
                    // available because ReadDatabase included them.
                    currentStoredModule.CompanyReference.EntityKey = item.Company.EntityKey;
                    currentStoredModule.PV_CellTypeReference.EntityKey = item.PV_CellType.EntityKey;
                }
            }
            Context.SaveChanges();

        }

        /// <summary>
        /// Grid-connected inverters also carry InvMPP and efficiency-point rows, which
        /// AddNewProduct does not move, so this method moves them itself. For an existing inverter
        /// the stored rows of both kinds are deleted and saved, then the file's rows are attached
        /// as new. The sets are replaced, not merged.
        /// </summary>
        private void UpdateGridConns(PvDbContext localProdContext, AlsavexUpdateEventHandler alsavex_UpdateEventHandler, IOrderedQueryable<Products_PVInvGridConn> invGrids)
        {
            var productTypeId = DBProductTypeInfo.InvGridConId;
            foreach (var item in invGrids)
            {
                if (!Context.HasProduct<Products_PVInvGridConn>(item.ID))
                {
                    SendMessage(ProductTypeInfo._InverterType, item.Company.Name, item.Name, alsavex_UpdateEventHandler, productTypeId, item.ID, item.Company.ID);
                    // The inverter-specific children go first; AddNewProduct then moves the shared
                    // collections and the product itself.
                    foreach (var invmpp in item.InvMPP.ToArray())
                    {
                        localProdContext.InvMPPs.Detach(invmpp);
                        Context.InvMPPs.Attach(invmpp);
                        Context.ObjectStateManager.ChangeObjectState(invmpp, EntityState.Added);
                    }

                    foreach (var invEff in item.InvEfficiencyPoints.ToArray())
                    {
                        localProdContext.InvEfficiencyPointSet.Detach(invEff);
                        Context.InvEfficiencyPointSet.Attach(invEff);
                        Context.ObjectStateManager.ChangeObjectState(invEff, EntityState.Added);
                    }
                    AddNewProduct(localProdContext, item);
                }
                else
                {
                    object cachedObject=null;
                    // The file entity's key has the same entity set and ID as the stored row,
                    // which HasProduct has just found. The lookup returns the stored inverter from
                    // the cache or the store.
                    if(Context.TryGetObjectByKey(item.EntityKey, out cachedObject))
                    {
                        var prod = cachedObject as Products_PVInvGridConn;
                        // Loading before deleting puts every stored MPP row under tracking, and
                        // DeleteObject acts only on tracked entities.
                        if(!prod.InvMPP.IsLoaded)
                        {
                            prod.InvMPP.Load();
                        }
                        foreach(var invmpp in prod.InvMPP.ToArray())
                        {
                            Context.DeleteObject(invmpp);
                        }

                        if (!prod.InvEfficiencyPoints.IsLoaded)
                        {
                            prod.InvEfficiencyPoints.Load();
                        }
                        foreach (var invEff in prod.InvEfficiencyPoints.ToArray())
                        {
                            Context.DeleteObject(invEff);
                        }
                        // Saving the deletions first removes them from the state manager, so
                        // incoming rows that reuse a stored row's key can be attached without a
                        // key conflict.
                        Context.SaveChanges();
                    }
                    // This runs whether or not the stored inverter was found, so the update branch
                    // always adds the file's rows.
                    foreach (var invmpp in item.InvMPP.ToArray())
                    {
                        localProdContext.InvMPPs.Detach(invmpp);
                        Context.InvMPPs.Attach(invmpp);
                        Context.ObjectStateManager.ChangeObjectState(invmpp, EntityState.Added);
                    }

                    foreach (var invEff in item.InvEfficiencyPoints.ToArray())
                    {
                        localProdContext.InvEfficiencyPointSet.Detach(invEff);
                        Context.InvEfficiencyPointSet.Attach(invEff);
                        Context.ObjectStateManager.ChangeObjectState(invEff, EntityState.Added);
                    }

                    // Scalar values and shared collections are applied after the replacement
                    // children are staged; the SaveChanges after the loop writes them together.
                    UpdateOriginalProduct(localProdContext, item);
                    var currentStoredInvGrid = (from prod in Context.Products.OfType<Products_PVInvGridConn>()
                                                where prod.ID.Equals(item.ID)
                                                select prod).FirstOrDefault();
                    currentStoredInvGrid.CompanyReference.EntityKey = item.Company.EntityKey;
                }
            }
            Context.SaveChanges();
        }

        /// <summary>
        /// Batteries replace their capacity points the same way inverters replace their child rows,
        /// then the company and the five lookup references are re-pointed to the file's keys.
        /// </summary>
        private void UpdatePvBatteries(PvDbContext localProdContext, AlsavexUpdateEventHandler alsavex_UpdateEventHandler, IQueryable<Products_PVBattery> batteries)
        {
            var productTypeId = DBProductTypeInfo.PvBatterieId;
            foreach (var item in batteries)
            {
                if (!Context.HasProduct<Products_PVBattery>(item.ID))
                {
                    SendMessage(ProductTypeInfo._BatteriesType, item.Company.Name, item.Name, alsavex_UpdateEventHandler, productTypeId, item.ID, item.Company.ID);
                    foreach (var currObject in item.BatterieCapacityCurrentPoints.ToArray())
                    {
                        localProdContext.BatterieCapacityCurrentPoints.Detach(currObject);
                        Context.BatterieCapacityCurrentPoints.Attach(currObject);
                        Context.ObjectStateManager.ChangeObjectState(currObject, EntityState.Added);
                    }
                    AddNewProduct(localProdContext, item);
                }
                else
                {
                    object cachedObject = null;
                    if (Context.TryGetObjectByKey(item.EntityKey, out cachedObject))
                    {
                        var prod = cachedObject as Products_PVBattery;
                        if(!prod.BatterieCapacityCurrentPoints.IsLoaded)
                        {
                            prod.BatterieCapacityCurrentPoints.Load();
                        }
                        foreach (var currPoint in prod.BatterieCapacityCurrentPoints.ToArray())
                        {
                            Context.DeleteObject(currPoint);
                        }

                        // Saving here clears the deleted points before the file's points are
                        // attached. The re-adding sits inside the found branch, so it runs only
                        // when TryGetObjectByKey located the stored battery.
                        Context.SaveChanges();
                        foreach (var currObject in item.BatterieCapacityCurrentPoints.ToArray())
                        {
                            localProdContext.BatterieCapacityCurrentPoints.Detach(currObject);
                            Context.BatterieCapacityCurrentPoints.Attach(currObject);
                            Context.ObjectStateManager.ChangeObjectState(currObject, EntityState.Added);
                        }

                    }
                    UpdateOriginalProduct(localProdContext, item);
                    var currentStoredBattery = (from prod in Context.Products.OfType<Products_PVBattery>()
                                                where prod.ID.Equals(item.ID)
                                                select prod).FirstOrDefault();
                    currentStoredBattery.CompanyReference.EntityKey = item.Company.EntityKey;

                    // Each lookup reference takes the EntityKey of the file battery's related row,
                    // which the Include calls in ReadDatabase loaded.
                    currentStoredBattery.BatteryApplicationsReference.EntityKey = item.BatteryApplications.EntityKey;
                    currentStoredBattery.BatteryConstructionsReference.EntityKey = item.BatteryConstructions.EntityKey;
                    currentStoredBattery.BatteryFenceConstructionsReference.EntityKey = item.BatteryFenceConstructions.EntityKey;
                    currentStoredBattery.BatteryTypesReference.EntityKey = item.BatteryTypes.EntityKey;
                    currentStoredBattery.BatteryNormsReference.EntityKey = item.BatteryNorms.EntityKey;

                }
            }
            // One save per query commits the additions and updates for every battery in it.
            Context.SaveChanges();


        }

        /// <summary>
        /// Upserts companies by ID. A missing one is rebuilt through the CreateCompany factory,
        /// with the current user as creator and the file's IsUserDefined flag, and an existing one
        /// gets the file's values applied. Unlike the utility-company and state steps, this method
        /// saves at the end.
        /// </summary>
        private void UpdateCompanies(PvDbContext localProdContext, AlsavexUpdateEventHandler alsavex_UpdateEventHandler)
        {
            var companies = (from comp in localProdContext.CompanySet
                             select comp).ToList();
            foreach (var company in companies)
            {
                var companyID = company.ID;

                if (!Context.HasCompany(company.ID))
                {
                    // Company events pass Guid.Empty as both product-type and product ID, since
                    // default(Guid) is Guid.Empty.
                    SendMessage(ProductTypeInfo._CompananyType, company.Name, Properties.Resource.RS_NeuerEintrag, alsavex_UpdateEventHandler, default(Guid), default(Guid), company.ID);
                    var comp = QuareTix.PV.Contracts.Model.Company.CreateCompany(company.ID, company.Name, company.UpdatedAt, company.CreatedAt, Environment.UserName);
                    comp.Name = company.Name;
                    comp.IsUserDefined = company.IsUserDefined;
                    Context.CompanySet.AddObject(comp);
                }
                else
                {
                    ((ObjectSet<QuareTix.PV.Contracts.Model.Company>)Context.CompanySet).ApplyCurrentValues(company);
                }
            }
            Context.SaveChanges();
        }

        /// <summary>
        /// Battery inverters follow the grid-inverter pattern with one child kind, their
        /// bidirectional efficiency points. The points are moved with the product when it is new.
        /// For a stored product the old points are deleted and saved, then the file's points are
        /// added.
        /// </summary>
        private void UpdateInvBidirectionals(PvDbContext localProdContext, AlsavexUpdateEventHandler alsavex_UpdateEventHandler, IQueryable<Products_PVInvBidirectional> invBidirectionals)
        {
            var productTypeId = DBProductTypeInfo.PvInvBidirectionalId;
            foreach (var item in invBidirectionals)
            {
                if (!Context.HasProduct<Products_PVInvBidirectional>(item.ID))
                {
                    SendMessage(ProductTypeInfo._BatterieInverter, item.Company.Name, item.Name, alsavex_UpdateEventHandler, productTypeId, item.ID, item.Company.ID);
                    foreach (InvBiDirectEfficiencyPoints invBid in item.InvBiDirectEfficiencyPoints.ToArray())
                    {
                        localProdContext.InvBiDirectEfficiencyPoints.Detach(invBid);
                        Context.InvBiDirectEfficiencyPoints.Attach(invBid);
                        Context.ObjectStateManager.ChangeObjectState(invBid, EntityState.Added);
                    }
                    AddNewProduct(localProdContext, item);
                }
                else
                {
                    object cachedObject = null;
                    if(Context.TryGetObjectByKey(item.EntityKey, out cachedObject))
                    {
                        var prod = cachedObject as Products_PVInvBidirectional;
                        if(!prod.InvBiDirectEfficiencyPoints.IsLoaded)
                        {
                            prod.InvBiDirectEfficiencyPoints.Load();
                        }
                        foreach(InvBiDirectEfficiencyPoints invBid in prod.InvBiDirectEfficiencyPoints.ToArray())
                        {
                            Context.DeleteObject(invBid);
                        }
                        Context.SaveChanges();
                    }
                    foreach (InvBiDirectEfficiencyPoints invBid in item.InvBiDirectEfficiencyPoints.ToArray())
                    {
                        localProdContext.InvBiDirectEfficiencyPoints.Detach(invBid);
                        Context.InvBiDirectEfficiencyPoints.Attach(invBid);
                        Context.ObjectStateManager.ChangeObjectState(invBid, EntityState.Added);
                    }
                    UpdateOriginalProduct(localProdContext, item);
                    var currentStoredInvBid = (from prod in Context.Products.OfType<Products_PVInvBidirectional>()
                                               where prod.ID.Equals(item.ID)
                                               select prod).FirstOrDefault();
                    // Only the company reference is re-pointed for battery inverters.
                    currentStoredInvBid.CompanyReference.EntityKey = item.Company.EntityKey;
                }
            }
            Context.SaveChanges();


        }

        /// <summary>
        /// Generators replace their fuel-consumption rows on update and re-point only the company.
        /// The Fuels included by the query are not touched by this method or by the helpers it
        /// calls.
        /// </summary>
        private void UpdateGenerators(PvDbContext localProdContext, AlsavexUpdateEventHandler alsavex_UpdateEventHandler, IQueryable<Products_Generator> generators)
        {
            var productTypeId = DBProductTypeInfo.GeneratorId;
            foreach (var item in generators)
            {
                if (!Context.HasProduct<Products_Generator>(item.ID))
                {
                    SendMessage(ProductTypeInfo._GeneratorsType, item.Company.Name, item.Name, alsavex_UpdateEventHandler, productTypeId, item.ID, item.Company.ID);
                    foreach (var currObject in item.GeneratorFuelConsumptions.ToArray())
                    {
                        localProdContext.GeneratorFuelConsumptions.Detach(currObject);
                        Context.GeneratorFuelConsumptions.Attach(currObject);
                        Context.ObjectStateManager.ChangeObjectState(currObject, EntityState.Added);
                    }
                    AddNewProduct(localProdContext, item);
                }
                else
                {
                    object cachedObject=null;
                    if(Context.TryGetObjectByKey(item.EntityKey, out cachedObject))
                    {
                        var prod = cachedObject as Products_Generator;
                        if(!prod.GeneratorFuelConsumptions.IsLoaded)
                        {
                            prod.GeneratorFuelConsumptions.Load();
                        }
                        foreach(var gen in prod.GeneratorFuelConsumptions.ToArray())
                        {
                            Context.DeleteObject(gen);
                        }
                        Context.SaveChanges();
                    }
                    foreach (var currObject in item.GeneratorFuelConsumptions.ToArray())
                    {
                        localProdContext.GeneratorFuelConsumptions.Detach(currObject);
                        Context.GeneratorFuelConsumptions.Attach(currObject);
                        Context.ObjectStateManager.ChangeObjectState(currObject, EntityState.Added);
                    }
                    UpdateOriginalProduct(localProdContext, item);
                    var currentStoredGenerator = (from prod in Context.Products.OfType<Products_Generator>()
                                                  where prod.ID.Equals(item.ID)
                                                  select prod).FirstOrDefault();
                    currentStoredGenerator.CompanyReference.EntityKey = item.Company.EntityKey;
                }
            }
            Context.SaveChanges();

        }

        /// <summary>
        /// Copies the version numbers and UpdatedAt of the file's first DBVersion row onto the
        /// first row in the main database, then saves. Afterwards GetLastUpdateDate returns the
        /// file's UpdatedAt. The save also writes anything still staged, such as utility companies
        /// and states when no tariffs were processed.
        /// </summary>
        private void UpdateDBVersion(PvDbContext localProdContext)
        {
            var newDbVersion = localProdContext.DBVersion.FirstOrDefault();
            var dbVersion = Context.DBVersion.FirstOrDefault();
            dbVersion.MinorVersion = newDbVersion.MinorVersion;
            dbVersion.UpdatedAt = newDbVersion.UpdatedAt;
            dbVersion.Version = newDbVersion.Version;
            Context.SaveChanges();
        }

        /// <summary>
        /// Upserts states by ID in the same way as UpdateUtilityCompanies, staging changes without
        /// saving. A new state is built through CreateState from CountryID, name and both
        /// timestamps, with CreatedBy set to the current user.
        /// </summary>
        private void UpdateStates(PvDbContext localProdContext, AlsavexUpdateEventHandler alsavex_UpdateEventHandler)
        {
            var localStates = localProdContext.States.Select(a => a).ToList();
            foreach (var item in localStates)
            {
                // FirstOrDefault with a predicate queries Context's store, so null means no stored
                // state has this ID.
                if (Context.States.FirstOrDefault(x => x.ID.Equals(item.ID)) == null)
                {
                    // New states are reported with the company type label and the state's ID as
                    // company ID, with empty product-type and product IDs.
                    SendMessage(ProductTypeInfo._CompananyType, item.Name, Properties.Resource.RS_NeuerEintrag, alsavex_UpdateEventHandler, default(Guid), default(Guid), item.ID);
                    var itemId = item.ID;
                    var state = State.CreateState(item.ID, item.CountryID, item.Name, item.UpdatedAt, item.CreatedAt);
                    state.Name = item.Name;
                    state.CreatedBy = Environment.UserName;
                    state.IsUserDefined = item.IsUserDefined;
                    Context.States.AddObject(state);
                }
                else
                {
                    ((ObjectSet<State>)Context.States).ApplyCurrentValues(item);
                }
            }
        }

        /// <summary>
        /// Processes and saves tariffs one at a time. A new tariff is moved over with every concept
        /// and each concept's range values. For a stored tariff, its concepts and range values are
        /// deleted and saved, the file's are moved in, its scalar values are applied and its State,
        /// Country and utility-company references are re-pointed.
        /// </summary>
        private void UpdateTariffs(PvDbContext localProdContext, AlsavexUpdateEventHandler alsavex_UpdateEventHandler, IQueryable<Tariff> tariffs)
        {
            foreach (var item in tariffs)
            {
                // The stored tariff is loaded with its related rows so the update branch can walk
                // its concepts and reassign its references.
                Tariff localTariff = Context.Tariffs.Include("State").Include("Country").Include("TariffConcepts").Include("UtilityCompany").
                                                     FirstOrDefault(t => t.ID == item.ID);

                if (localTariff == null)
                {
                    // IsDemandTariff is nullable, and Value throws InvalidOperationException when
                    // it has no value. True picks the demand-tariff type ID, false the
                    // production-tariff one.
                    var productTypeId = item.IsDemandTariff.Value ? DBProductTypeInfo.DemandTariffId : DBProductTypeInfo.ProductionTariffId;
                    SendMessage(ProductTypeInfo._Tarif, item.State.Name, item.Name, alsavex_UpdateEventHandler, productTypeId, item.ID, Guid.Empty);
                    foreach (TariffConcept concept in item.TariffConcepts.ToArray())
                    {
                        TariffConcept tariffConcept = concept;
                        // Range values are moved before their concept, each concept before the
                        // tariff, and every one is marked Added so SaveChanges inserts it.
                        foreach (TariffRangeValue rangeValue in tariffConcept.TariffRangeValues.ToArray())
                        {
                            TariffRangeValue tariffRangeValue = rangeValue;
                            localProdContext.TariffRangeValues.Detach(tariffRangeValue);
                            Context.TariffRangeValues.Attach(tariffRangeValue);
                            Context.ObjectStateManager.ChangeObjectState(tariffRangeValue, EntityState.Added);
                        }
                        localProdContext.TariffConcepts.Detach(tariffConcept);
                        Context.TariffConcepts.Attach(tariffConcept);
                        Context.ObjectStateManager.ChangeObjectState(tariffConcept, EntityState.Added);
                    }
                    
                    localProdContext.Tariffs.Detach(item);
                    Context.Tariffs.Attach(item);
                    Context.ObjectStateManager.ChangeObjectState(item, EntityState.Added);
                }
                else
                {
                    //Delete all tariff concepts 
                    if (!localTariff.TariffConcepts.IsLoaded)
                    {
                        localTariff.TariffConcepts.Load();
                    }
                    // Each stored concept is marked deleted together with its range values. The
                    // range values are read from the concept's collection as it stands, without a
                    // Load call.
                    foreach (TariffConcept conceptToDelete in localTariff.TariffConcepts.ToArray())
                    {
                        TariffConcept currConceptToDelete = conceptToDelete;
                        foreach (TariffRangeValue rangeValue in currConceptToDelete.TariffRangeValues.ToArray())
                        {
                            TariffRangeValue tariffRangeValue = rangeValue;
                            Context.DeleteObject(tariffRangeValue);
                        }
                        Context.DeleteObject(currConceptToDelete);
                    }
                    // Saving the deletions before the file's concepts are attached keeps old and
                    // new rows with the same keys from meeting in the state manager.
                    Context.SaveChanges();

                    foreach (TariffConcept concept in item.TariffConcepts.ToArray())
                    {
                        TariffConcept currConcept = concept;
                        foreach (TariffRangeValue rangeValue in currConcept.TariffRangeValues.ToArray())
                        {
                            TariffRangeValue tariffRangeValue = rangeValue;
                            localProdContext.TariffRangeValues.Detach(tariffRangeValue);
                            Context.TariffRangeValues.Attach(tariffRangeValue);
                            Context.ObjectStateManager.ChangeObjectState(tariffRangeValue, EntityState.Added);
                        }
                        localProdContext.TariffConcepts.Detach(currConcept);
                        Context.TariffConcepts.Attach(currConcept);
                        Context.ObjectStateManager.ChangeObjectState(currConcept, EntityState.Added);
                    }
                    ((ObjectSet<Tariff>)Context.Tariffs).ApplyCurrentValues(item);
                    // References are set by key from the file tariff. State and Country copy the
                    // reference keys, and the utility company uses the key of the loaded
                    // UtilityCompany entity.
                    localTariff.StateReference.EntityKey = item.StateReference.EntityKey;
                    localTariff.CountryReference.EntityKey = item.CountryReference.EntityKey;
                    localTariff.UtilityCompanyReference.EntityKey = item.UtilityCompany.EntityKey;

                }
                // Each tariff is saved on its own; the first save in this loop also writes the
                // utility companies and states staged earlier.
                Context.SaveChanges();
            }
        }

        /// <summary>
        /// Builds one progress event whose Messages list holds the type name, company name and
        /// product name in that order. The handler is called synchronously with this adapter as
        /// sender, so an exception it throws stops the import and reaches the caller of Import.
        /// </summary>
        private void SendMessage(string productTypeName, string companyName, string productName, AlsavexUpdateEventHandler alsavex_UpdateEventHandler, Guid productTypeId, Guid productId, Guid companyId)
        {
            // With no handler nothing is built or sent, and the import runs the same way.
            if (alsavex_UpdateEventHandler == null) return;

            List<string> msgList = new List<string>();
            msgList.Add(productTypeName);
            msgList.Add(companyName);
            msgList.Add(productName);
            AlsavexUpdateEventArgs info = new AlsavexUpdateEventArgs() { CompanyID = companyId, ProductID = productId, ProductTypeID = productTypeId, Messages = msgList };

            alsavex_UpdateEventHandler.Invoke(this, info);

        }

        public DateTime GetLastUpdateDate()
        {
            // Reads the first DBVersion row of the main database. When the table is empty, the
            // current local time is returned instead.
            var storeDbVersion = Context.DBVersion.FirstOrDefault();
            return storeDbVersion != null ? storeDbVersion.UpdatedAt : DateTime.Now;
        }

        public static string GetConnectionStringSdf(string sdfFileName)
        {
            // Builds an entity connection string for an .sdf path without opening anything. For a
            // path pv.sdf the provider connection string part is Data Source='pv.sdf'. Being
            // static, it works without an adapter instance or Context.
            string ConnectionString = string.Format("Data Source='{0}'", sdfFileName);
            string entityConnString = new EntityConnectionStringBuilder()
            {
                Provider = "System.Data.SqlServerCe",                                              
                Metadata = "res://*/EfModel.csdl|res://*/EfModel.ssdl|res://*/EfModel.msl",
                ProviderConnectionString = ConnectionString
            }.ToString();

            return entityConnString;
        }

    }
}
