/*
 * Loads lightweight product and tariff rows for GUIs by running stored procedures through a
 * PvDbContext resolved from IoCFactory, with the rows mapped into DbFastDataset2ViewModel.
 * buildProductTypeQuery picks the procedure for a product type. GetAllDataSetsFromProductType runs
 * it and stamps each row, and GetAllCompanyOrCountryForId reduces those rows to distinct company
 * or country names. The favorites filters and GetAllFromFavorites share one lazily resolved
 * IFavorites. Each query method opens and disposes its own context.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Contracts;
using QuareTix.PV.IoC;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Contracts.Model;
using System.Diagnostics;

namespace QuareTix.PV.Calculation
{
    /// <summary>
    /// Fast ProductService
    /// Fetches Products only required for GUIs.
    /// </summary>
    public class ProductService2
    {
        /// <summary>
        /// Stays null until FavoritesRepo is first read, then holds that instance for the life of
        /// this service. A subclass that assigns it before that read supplies its own repository.
        /// </summary>
        protected IFavorites favoritesRepo;

        protected IFavorites FavoritesRepo
        {
            // The ?? resolves only while the field is null, so repeated reads reuse the first
            // resolved repository.
            get { return favoritesRepo ?? (favoritesRepo = IoCFactory.Resolve<IFavorites>()); }
        }

        /// <summary>
        /// Fetches all Companies or Country for a special Product Category.
        /// Fastest Option, only fields are fetched from the database that are needed for the GUIs.
        /// </summary>
        public Dictionary<Guid, string> GetAllCompanyOrCountryForId(Guid productTypeId)
        {
            Dictionary<Guid, string> tmp = new Dictionary<Guid, string>();

            List<DbFastDataset2ViewModel> result = GetAllDataSetsFromProductType(productTypeId);
            foreach (var item in result)
            {
                // On duplicate ids the first row's name wins, in the order the procedure returns
                // rows: rows (A,"X") then (A,"Y") give {A:"X"}.
                if (!tmp.ContainsKey(item.CompanyOrCountryId))
                {
                    tmp.Add(item.CompanyOrCountryId, item.CompanyOrCountryName);
                }
            }
            return tmp;
        }

        /// <summary>
        /// Creates a String contianing the sql command 
        /// </summary>
        private string buildProductTypeQuery(Guid productTypeId)
        {
            // This is the default for any product type not matched by the checks below; the Guid
            // is written in its standard hyphenated form inside quotes.
            string query = String.Format("EXEC [Parameter_fastDS2] '{0}',null,null,null,null,null", productTypeId);

            // All three tariff ids use the tariff procedure. The flag is Convert.ToInt32 of a
            // bool, so DemandTariffId passes 1 while ProductionTariffId and AllTariffsId both pass
            // 0.
            if (productTypeId.Equals(DBProductTypeInfo.ProductionTariffId) || productTypeId.Equals(DBProductTypeInfo.DemandTariffId) || productTypeId.Equals(DBProductTypeInfo.AllTariffsId))
            {
                query = String.Format("EXEC [Parameter_fastDS2_Tariffs] @PricingModelType = {0}, @CountryId = null", Convert.ToInt32(productTypeId.Equals(DBProductTypeInfo.DemandTariffId)));
            }

            if (productTypeId.Equals(DBProductTypeInfo.PvModuleId))
            {
                query = String.Format("EXEC [Parameter_fastDS2_PvModules] '{0}',null,null,null,null,null,null,null,null,null,null,null,null,null,null,null", productTypeId);
            }
            if (productTypeId.Equals(DBProductTypeInfo.InvGridConId))
            {
                query = String.Format("EXEC [Parameter_fastDS2_InvGridCon] '{0}',null,null,null,null,null,null,null,null,null,null,null,null", productTypeId);
            }
            if (productTypeId.Equals(DBProductTypeInfo.PvBatterieSystemId))
            {
                query = String.Format("EXEC [Parameter_fastDS2_PvBatterySystem] '{0}',null,null,null,null,null,null,null,null,null,null,null,null,null,null,null", productTypeId);
            }

            return query;
        }

        /// <summary>
        /// Fetches all data sets of a product type
        /// </summary> 
        public List<DbFastDataset2ViewModel> GetAllDataSetsFromProductType(Guid productTypeId)
        {
            using (var db = IoCFactory.Resolve<PvDbContext>())
            {
                string query = buildProductTypeQuery(productTypeId);
                // Copying into a List enumerates the query immediately, so rows are read while the
                // context is still open, before the using block disposes it.
                List<DbFastDataset2ViewModel> result = new List<DbFastDataset2ViewModel>(db.ExecuteStoreQuery<DbFastDataset2ViewModel>(query));

                foreach (var tariff in result)
                {
                    // Every row is set to the requested type id, so the row carries the type it
                    // was fetched for whatever the mapping produced.
                    tariff.ProductTypeId = productTypeId;

                    if (productTypeId.Equals(DBProductTypeInfo.ProductionTariffId) || productTypeId.Equals(DBProductTypeInfo.DemandTariffId) || productTypeId.Equals(DBProductTypeInfo.AllTariffsId))
                    {
                        // Only tariff rows get Discontinued negated, matching the inversion in
                        // GetAllFromFavorites; other product types keep the flag as returned.
                        tariff.Discontinued = !tariff.Discontinued;
                    }
                }

                return result;
            }
        }

        /// <summary>
        /// Removes all Items from the Dictionary that are not in the Favorites List
        /// </summary>
        public Dictionary<Guid, string> FilterCompanies(Dictionary<Guid, string> dict)
        {
            var fav = FavoritesRepo;
            // Builds a new dictionary and leaves the input unchanged, making one
            // IsCompanyInFavorites call per entry.
            var companies = dict.Where(item => fav.IsCompanyInFavorites(item.Key)).ToDictionary(item => item.Key, item => item.Value);
            return companies;
        }

        /// <summary>
        /// Removes all items from the list that are not in the Favorites List
        /// </summary>
        public IEnumerable<DbFastDataset2ViewModel> FilterProducts(IEnumerable<DbFastDataset2ViewModel> list)
        {
            var fav = FavoritesRepo;
            // Where is deferred, so favorites are checked only when the caller enumerates the
            // result, and again on each enumeration.
            return list.Where(item => fav.IsProductInFavorites(item.ProductOrTariffId));
        }

        /// <summary>
        /// Fetches all Products and Tariffs belonging to the Favorites List
        /// </summary>
        public List<DbFastDataset2ViewModel> GetAllFromFavorites()
        {
            var sw = Stopwatch.StartNew();
            List<DbFastDataset2ViewModel> result = new List<DbFastDataset2ViewModel>();

            var favoritesRepo = FavoritesRepo;

            // Product and tariff ids are merged into one list, so a row matches whether its
            // ProductOrTariffId is a product or a tariff id.
            List<Guid> idList = favoritesRepo.GetAllProductsInFavorites();

            idList.AddRange(favoritesRepo.GetAllTarifsInFavorites());

            using (var db = IoCFactory.Resolve<PvDbContext>())
            {
                // With every argument null the procedure is called without a product type filter.
                // Its rows are then filtered in memory against idList and, unlike the tariff rows
                // below, keep whatever ProductTypeId the mapping gave them.
                string query = string.Format("EXEC [Parameter_fastDS2] null,null,null,null,null,null");
                List<DbFastDataset2ViewModel> q = new List<DbFastDataset2ViewModel>(db.ExecuteStoreQuery<DbFastDataset2ViewModel>(query));

                result.AddRange(q.FindAll(fc => idList.Contains(fc.ProductOrTariffId)));

                // Pricing model 0 is tagged as ProductionTariffId here, as in buildProductTypeQuery.
                // Discontinued is inverted as in GetAllDataSetsFromProductType.
                query = string.Format("EXEC [Parameter_fastDS2_Tariffs] 0,null");
                q = new List<DbFastDataset2ViewModel>(db.ExecuteStoreQuery<DbFastDataset2ViewModel>(query));

                foreach (var tariff in q)
                {
                    // fc is the same object as tariff, so these changes land on the rows in q and
                    // are present in what the following FindAll returns.
                    DbFastDataset2ViewModel fc = tariff;
                    fc.ProductTypeId = DBProductTypeInfo.ProductionTariffId;
                    fc.Discontinued = !fc.Discontinued;
                }

                result.AddRange(q.FindAll(fc => idList.Contains(fc.ProductOrTariffId)));

                // Pricing model 1 rows are tagged DemandTariffId.
                query = string.Format("EXEC [Parameter_fastDS2_Tariffs] 1,null");
                q = new List<DbFastDataset2ViewModel>(db.ExecuteStoreQuery<DbFastDataset2ViewModel>(query));

                foreach (var tariff in q)
                {
                    DbFastDataset2ViewModel fc = tariff;
                    fc.ProductTypeId = DBProductTypeInfo.DemandTariffId;
                    fc.Discontinued = !fc.Discontinued;
                }

                result.AddRange(q.FindAll(fc => idList.Contains(fc.ProductOrTariffId)));
            }

            var time = sw.ElapsedMilliseconds;

            return result;
        }
    }
}
