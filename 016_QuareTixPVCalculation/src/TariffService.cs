/*
 * Reads tariff rows through the context and turns them into one of two view model kinds, picked by
 * IsDemandTarif: demand tariffs with single base, demand and energy prices, or production tariffs
 * with ranged feed-in, consumption and generation tables. The listing methods filter the rows and
 * pass them to one of two iterator methods that map each row into a view model only as the caller
 * enumerates. Those mappings, and the listable-item dictionary, look up country names in
 * TranslatedCountries, so it must be filled before results are enumerated. Saving runs the other
 * way: SaveViewModel picks a helper by runtime type, which finds or creates the entity, copies the
 * view model onto it and commits through the context. Favorites calls go to a repository that is
 * resolved on first use.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.Objects.DataClasses;
using QuareTix.PV.ViewModels;
using System.Data.Objects;
using QuareTix.PV.IoC;
using QuareTix.PV.Serialization;
using AutoMapper;
using QuareTix.PV.Contracts;
using System.Data;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.DB;
using QuareTix.Common;


namespace QuareTix.PV.Calculation
{
    /// <summary>
    /// Serves both the tariff and the item-selection interfaces from one context. IsDemandTarif
    /// acts as a mode switch that the list, search, field-info and new-item methods read on each
    /// call, so one instance returns one tariff kind at a time.
    /// </summary>
    public class TariffService : ITariffService, IDbItemSelctionService
    {
        /// <summary>
        /// Localization depending dictionary to translate countries accessed by their id
        /// </summary>
        public Dictionary<Guid, String> TranslatedCountries { get; set; }

        /// <summary>
        /// True selects demand tariffs and their view model type; false selects production tariffs.
        /// Queries compare it with the entity's IsDemandTariff column.
        /// </summary>
        public Boolean IsDemandTarif { get; set; }

        #region Protected Properties

        /// <summary>
        /// All reads, deletes and saves in this class go through this context; it is set once in
        /// the constructor.
        /// </summary>
        protected IMainModuleContext context;

        /// <summary>
        /// Left null until FavoritesRepo is first read. Being protected, a subclass can also assign
        /// it, and the getter then keeps that instance.
        /// </summary>
        protected IFavorites favoritesRepo;
        protected IFavorites FavoritesRepo
        {
            get
            {
                // The repository is resolved from the IoC factory on first access and cached, so
                // later calls reuse the same instance.
                if (favoritesRepo == null)
                    favoritesRepo = IoCFactory.Resolve<IFavorites>();
                return favoritesRepo;
            }
        }

        #endregion

        #region ctor

        /// <summary>
        /// Only stores the context. The caller must still set IsDemandTarif and TranslatedCountries
        /// before listing or mapping tariffs.
        /// </summary>
        public TariffService(IMainModuleContext context)
        {
            this.context = context;
        }

        #endregion

        #region ITariffService Member

        /// <summary>
        /// Returns every tariff of the current kind, unfiltered. The result is deferred, so nothing
        /// is queried until the caller enumerates it.
        /// </summary>
        public IEnumerable<IDbItem> GetAll()
        {
            // The Include paths load utility company, state and concepts along with each tariff,
            // so the demand mapping can read them without further loads. The IsDemandTariff filter
            // is part of the query.
            var list = context.Tariffs.Include(obj => obj.UtilityCompany).Include(obj => obj.State).
                Include(obj => obj.TariffConcepts).Where(s => s.IsDemandTariff == this.IsDemandTarif).Select(s => s);
            if (IsDemandTarif)
            {
                return GetDemandTariffViewModelList(list);
            }
            else
                return GetProductionTariffViewModelList(list);
        }

        /// <summary>
        /// Maps country ID to its stored name, not the translated one, and adds entries in
        /// ascending name order.
        /// </summary>
        public Dictionary<Guid, String> GetCountryList()
        {
            var countries = context.CountrySet.Select(s => s);

            if (countries == null)
                return null;

            Dictionary<Guid, String> rtnCountries = new Dictionary<Guid, String>();

            foreach (Country c in countries.OrderBy(s => s.Name))
            {
                // Dictionary.Add throws ArgumentException if an ID repeats.
                rtnCountries.Add(c.ID, c.Name);
            }
            return rtnCountries;
        }

        /// <summary>
        /// Iterator. Each tariff is mapped by AutoMapper, and then the navigation fields and prices
        /// are copied by hand. Each tariff's Country must be available and its ID must be a key in
        /// TranslatedCountries; otherwise the indexer throws KeyNotFoundException partway through
        /// enumeration.
        /// </summary>
        public IEnumerable<IDbItem> GetDemandTariffViewModelList(IEnumerable<QuareTix.PV.Contracts.Model.Tariff> list)
        {
            foreach (var item in list)
            {
                // The map is registered on each pass of the loop, before each Map call.
                var mapper = Mapper.CreateMap<QuareTix.PV.Contracts.Model.Tariff, DbDemandTarifEditViewModel>();
                var vm = Mapper.Map<QuareTix.PV.Contracts.Model.Tariff, DbDemandTarifEditViewModel>(item);
                // Without a utility company, the name becomes an empty string and the ID keeps
                // whatever the mapping produced.
                if (item.UtilityCompany != null)
                {
                    vm.UtilityCompanyId = item.UtilityCompany.ID;
                    vm.UtilityCompanyName = item.UtilityCompany.Name;
                }
                else vm.UtilityCompanyName = String.Empty;
                // Without a state, StateId and StateName keep whatever the mapping produced.
                if (item.State != null)
                {
                    vm.StateId = item.State.ID;
                    vm.StateName = item.State.Name;
                }
                vm.City_1 = item.City;
                // The entity stores the customer type as an int, and it is cast straight to the
                // enum.
                vm.TypeOfCostumer = (TypeOfCostumer)item.TypeOfCustomer;
#pragma warning disable 612
                vm.CountryId = item.CountryID;
#pragma warning restore 612
                
                vm.CountryName = TranslatedCountries[item.Country.ID];
                // Concepts whose Concept value is not Base, Demand or Energy are skipped.
                foreach (TariffConcept concept in item.TariffConcepts)
                {
                    // Only the first range value of each concept is read, because a demand price
                    // is a single number. If a concept has no range values, rangeValue is null and
                    // the next access throws NullReferenceException. A null Value throws
                    // InvalidOperationException.
                    TariffRangeValue rangeValue = concept.TariffRangeValues.FirstOrDefault();
                    switch (concept.Concept)
                    {
                        case (int)DemandTariffConcept.Base:
#pragma warning disable 612
                            vm.BaseTariff = rangeValue.Value.Value;
#pragma warning restore 612
                            break;
                        case (int)DemandTariffConcept.Demand:
#pragma warning disable 612
                            vm.DemandTariff = rangeValue.Value.Value;
#pragma warning restore 612
                            break;
                        case (int)DemandTariffConcept.Energy:
#pragma warning disable 612
                            vm.EnergyTariff = rangeValue.Value.Value;
#pragma warning restore 612
                            break;
                    }
                }
                yield return vm;
            }
            
        }

        /// <summary>
        /// Describes the seven ProductionTariffViewModel columns a grid can show. FieldName comes
        /// from a property lambda, so it follows a property rename. The fixed Guid Ids give each
        /// field the same identity on every call. ID, IsUserDefined and UpdatedAt cannot be shown
        /// by the user; Name, InstallationType and ValidFrom are shown by default.
        /// </summary>
        private List<ProductFieldInfo> GetProductionFieldInfos()
        {
            var view = new ProductionTariffViewModel();
            var fieldInfos = new List<ProductFieldInfo>();

            fieldInfos.Add(new ProductFieldInfo() 
            {   FieldName = view.FieldName(vm => vm.Name), 
                FieldDescription = Properties.Resource.RS_Name, 
                CanUserViewField = true, 
                ShowAsDefault = true, 
                FieldType = typeof(String),
                Id = new Guid("49e94ab3-5c70-418e-a21a-8c2c2985bfb9")
            });
            fieldInfos.Add(new ProductFieldInfo()
            {
                FieldName = view.FieldName(vm => vm.InstallationType),
                FieldDescription = Properties.Resource.RS_Installationsart ,
                CanUserViewField = true,
                ShowAsDefault = true,
                FieldType = typeof(String),
                Id = new Guid("b2fa55af-4317-4b8f-856e-6d6c18f3d652")
            
            });

            fieldInfos.Add(new ProductFieldInfo()
            {
                FieldName = view.FieldName(vm => vm.ID),
                FieldDescription = "ID",
                CanUserViewField = false,
                ShowAsDefault = false,
                FieldType = typeof(Guid),
                Id = new Guid("b7117208-674b-4c42-8989-affdfc69d8fe")
            });

            fieldInfos.Add(new ProductFieldInfo()
            {
                FieldName = view.FieldName(vm => vm.ValidFrom),
                FieldDescription = Properties.Resource.RS_Gueltig_ab,
                CanUserViewField = true,
                ShowAsDefault = true,
                FieldType = typeof(DateTime),
                Id = new Guid("1c605774-7af4-4176-93a8-7996d7f173b2")
            });

            fieldInfos.Add(new ProductFieldInfo()
            {
                FieldName = view.FieldName(vm => vm.CountryName),
                FieldDescription = Properties.Resource.RS_Land ,
                CanUserViewField = true,
                ShowAsDefault = false,
                FieldType = typeof(String),
                Id = new Guid("77f31532-d6ed-4ac4-b769-ff561128b62f")
               
            });


            fieldInfos.Add(new ProductFieldInfo()
            {
                FieldName = view.FieldName(vm => vm.IsUserDefined),
                FieldDescription = Properties.Resource.RS_Eigener_Datensatz ,
                CanUserViewField = false,
                ShowAsDefault = false,
                FieldType = typeof(Boolean),
                Id = new Guid("0639e67d-4db8-47f2-8ef9-f3af67027ec8")
               
            });

            // FieldDefault of DateTime.MinValue is the value given for this column; only this
            // entry sets one.
            fieldInfos.Add(new ProductFieldInfo()
            {
                FieldName = view.FieldName(vm => vm.UpdatedAt),
                FieldDescription = Properties.Resource.RS_Letzte_Aktualisierung ,
                CanUserViewField = false,
                FieldDefault = DateTime.MinValue,
                ShowAsDefault = false,
                FieldType = typeof(DateTime),
                Id = new Guid("d4c56b22-c9bb-4e76-84f9-c25ba65f4faa")
                
            });
            return fieldInfos;
        }

        /// <summary>
        /// Iterator. Unlike GetAll(), the filtered callers do not use Include, so Country, the
        /// concepts and each concept's range values are loaded on demand here when not yet loaded.
        /// Needs TranslatedCountries to hold every country ID it meets.
        /// </summary>
        public IEnumerable<IDbItem> GetProductionTariffViewModelList(IEnumerable<QuareTix.PV.Contracts.Model.Tariff> list)
        {
            foreach (var item in list)
            {
                var mapper = Mapper.CreateMap<QuareTix.PV.Contracts.Model.Tariff, ProductionTariffViewModel>();
                var model = Mapper.Map<QuareTix.PV.Contracts.Model.Tariff, ProductionTariffViewModel>(item);
                if (item.State != null)
                {
                    model.StateName = item.State.Name;
                    model.StateID = item.State.ID;
                }
                model.City = item.City;
                // The Country reference is loaded before Country.ID, IsoCode and the
                // TranslatedCountries lookup read it.
                if(!item.CountryReference.IsLoaded)
                    item.CountryReference.Load();
                model.CountryId = item.Country.ID;
                model.CountryIso = item.Country.IsoCode;
                model.CountryName = TranslatedCountries[item.Country.ID];
                // User-defined rows stay editable and all others become read-only. A null
                // IsUserDefined throws InvalidOperationException.
                model.IsReadOnly = !item.IsUserDefined.Value;
                // The three range lists are emptied so they hold only the rows added from the
                // concepts below.
                model.FeedInTariff.RangeValues.Clear();
                model.ConsumptionTariff.RangeValues.Clear();
                model.GenerationTariff.RangeValues.Clear();
                // Select is deferred, so this sequence is only enumerated at the foreach and
                // therefore sees the concepts loaded just below.
                var concepts = item.TariffConcepts.Select(t => t);
                if (!item.TariffConcepts.IsLoaded)
                {
                    item.TariffConcepts.Load();
                }
                foreach (var concept in concepts)
                {
                    if (!concept.TariffRangeValues.IsLoaded)
                    {
                        concept.TariffRangeValues.Load();
                    }
                    // Also deferred; it enumerates the range values loaded just above.
                    var rangeValues = concept.TariffRangeValues.Select(r => r);
                    // Concept values outside FeedIn, Consumption and Generation match no case and
                    // are ignored.
                    switch ((ProductionTariffConcept)concept.Concept)
                    {
                        case ProductionTariffConcept.FeedIn:
                            // The stored unit key is swapped for its localized label. For example,
                            // "ct/kWh" becomes the RS_Monat resource text, and an unknown unit
                            // becomes null.
                            model.FeedInTariff.TariffUnit = GetLocalizedTariffUnit(concept.TariffUnit);
                            model.FeedInTariff.IsExpense = concept.IsExpense_;
                            foreach (var range in rangeValues)
                            {
                                // Key, Range and Value are nullable on the entity; a null in any
                                // of them throws InvalidOperationException here.
                                model.FeedInTariff.RangeValues.Add(new ProductionTariffRangeValues()
                                { 
                                    Id = range.ID,
                                    Key = range.Key.Value,
                                    Range = range.Range.Value,
                                    Value = range.Value.Value
                                });
                            }
                            break;
                        // Same steps as FeedIn, filling ConsumptionTariff.
                        case ProductionTariffConcept.Consumption:
                            model.ConsumptionTariff.TariffUnit = GetLocalizedTariffUnit(concept.TariffUnit);
                            model.ConsumptionTariff.IsExpense = concept.IsExpense_;
                             foreach (var range in rangeValues)
                            {
                                model.ConsumptionTariff.RangeValues.Add(new ProductionTariffRangeValues()
                                { 
                                    Id = range.ID,
                                    Key = range.Key.Value,
                                    Range = range.Range.Value,
                                    Value = range.Value.Value
                                });
                            }
                            break;

                        // Same steps as FeedIn, filling GenerationTariff.
                        case ProductionTariffConcept.Generation:
                            model.GenerationTariff.TariffUnit = GetLocalizedTariffUnit(concept.TariffUnit);
                            model.GenerationTariff.IsExpense = concept.IsExpense_;
                             foreach (var range in rangeValues)
                             {
                                model.GenerationTariff.RangeValues.Add(new ProductionTariffRangeValues() 
                                {
                                    Id = range.ID,
                                    Key = range.Key.Value,
                                    Range = range.Range.Value,
                                    Value = range.Value.Value
                                });
                             }
                            break;
                    }
                }
                yield return model;
            }
        }

        /// <summary>
        /// Maps state ID to name for one country. ToDictionary runs the query, and a repeated ID
        /// throws ArgumentException.
        /// </summary>
        public Dictionary<Guid, string> GetStateList(Guid countryId)
        {
            var states = context.States.Where(s => s.CountryID.Equals(countryId)).Select(s => s);

            if (states == null)
                return null;

            Dictionary<Guid,string> rtnStates = states.ToDictionary(
                                                                        keySelector: s => s.ID,
                                                                        elementSelector: s => s.Name
                                                            );

            // Guid.Empty is added as an extra key for the RS_Landesweit entry, shown in angle
            // brackets. Add throws if a state row itself has Guid.Empty as its ID. When that key
            // is saved back, the state lookup finds no row with that ID and sets State to null.
            rtnStates.Add(Guid.Empty, "<" + Properties.Resource.RS_Landesweit + ">");
            return rtnStates;
        }

        /// <summary>
        /// Passes both IDs straight to the repository's AddTarif.
        /// </summary>
        public void AddItemToFavorites(Guid listableItemId, Guid itemId)
        {
            FavoritesRepo.AddTarif(listableItemId, itemId);
        }

        /// <summary>
        /// Passing false, false, false means no favorites filter, no user-data filter, and
        /// available tariffs only. Every such tariff of the current kind in the country is added.
        /// ToList maps each one into a view model just to read its ID, so TranslatedCountries must
        /// already be filled.
        /// </summary>
        public virtual void AddListableItemToFavorites(Guid countryId)
        {
            List<IDbItem> tariffs = GetAll(countryId, false, false, false).ToList();
            if (tariffs.Count == 0)
            {
                // With no matching tariff, a single entry is added with Guid.Empty as the tariff
                // ID.
                FavoritesRepo.AddTarif(countryId, Guid.Empty);
            }
            foreach (IDbItem tariff in tariffs)
            {
                FavoritesRepo.AddTarif(countryId, tariff.ID);
            }
        }

        /// <summary>
        /// Returns a new K mapped from source through a K-to-K AutoMapper map, which is registered
        /// before each copy.
        /// </summary>
        public K CopyViewModel<K>(K source) where K : IDbItem
        {
            AutoMapper.Mapper.CreateMap<K, K>();
            return AutoMapper.Mapper.Map<K, K>(source);
        }

        /// <summary>
        /// Throws NullReferenceException for an unknown ID, because FirstOrDefault returns null.
        /// The concepts and their range values are loaded first so the context holds the whole tree
        /// when the tariff is deleted and saved.
        /// </summary>
        public void DeleteObject(Guid id)
        {
            var currenttariff = context.Tariffs.FirstOrDefault(t => t.ID == id);
            currenttariff.TariffConcepts.Load();
            foreach (var concept in currenttariff.TariffConcepts)
            {
                concept.TariffRangeValues.Load();
            }
            context.DeleteObject(currenttariff);
            context.SaveChanges();
        }

        /// <summary>
        /// The predicate runs in memory over every tariff row (see GetFilteredTariffs), which lets
        /// it call the favorites repository. Results are sorted by name and mapped to the current
        /// kind. For example, an empty listbleItemId with only onlyFavorites set returns available
        /// favorite tariffs from every country.
        /// </summary>
        public IEnumerable<IDbItem> GetAll(Guid listbleItemId, Boolean onlyFavorites, Boolean onlyUserDataSets, Boolean withNotAvailableProducts)
        {
            var tariffs =
                GetFilteredTariffs(t =>
                    {
                        if (t.IsDemandTariff != this.IsDemandTarif)
                            return false;
                        // Guid.Empty as the ID overrides the country match, so tariffs of all
                        // countries pass this step.
                        Boolean returnValue = t.CountryID.Equals(listbleItemId);

                        if (listbleItemId.Equals(Guid.Empty))
                            returnValue = true;

                        // A null IsUserDefined throws InvalidOperationException at this cast, but
                        // only when onlyUserDataSets is set.
                        if (onlyUserDataSets)
                            returnValue = returnValue && (Boolean)t.IsUserDefined;

                        if (onlyFavorites)
                        {
                            // Each tariff that passes the earlier checks costs one repository
                            // call.
                            returnValue = returnValue && this.FavoritesRepo.IsTarifInFavorites(t.ID);
                        }

                        // When withNotAvailableProducts is false, rows whose IsAvailable is false
                        // are dropped; a null there throws at the cast.
                        if (!withNotAvailableProducts)
                            returnValue = returnValue && (Boolean)t.IsAvailable;
                        return returnValue;
                    }).OrderBy(t => t.Name);
            if (IsDemandTarif)
            {
                return this.GetDemandTariffViewModelList(tariffs);
            }
            else return this.GetProductionTariffViewModelList(tariffs);
        }

        /// <summary>
        /// Searches tariff names of the current kind, with the RS_WKK resource text acting as a
        /// wildcard. Without a wildcard it is a case-insensitive substring search. Results are not
        /// sorted, unlike the filtered overload.
        /// </summary>
        public IEnumerable<IDbItem> GetAll(String searchCriteria)
        {
            // Position of the last wildcard, or -1 when there is none.
            var idx = searchCriteria.LastIndexOf(Properties.Resource.RS_WKK);
            // The criteria with every wildcard removed; only the start-only and end-only cases use
            // it.
            var sz = searchCriteria.Replace(Properties.Resource.RS_WKK, String.Empty);
            var tariffs = GetFilteredTariffs(p => {
                    if (p.IsDemandTariff != this.IsDemandTarif)
                        return false;
                    else if (searchCriteria.Contains(Properties.Resource.RS_WKK))
                    {
                        // With a wildcard only at the start, a name matches if it ends with the
                        // rest of the criteria. With a wildcard only at the end, it matches if it
                        // starts with the rest. Any other position matches if the name contains
                        // the parts between the wildcards in order.
                        if (idx != 0 && idx == searchCriteria.Length - 1 && searchCriteria.IndexOf(Properties.Resource.RS_WKK) == 0)
                            return ContainsPartsInOrder(p.Name, searchCriteria.Split(new[] { Properties.Resource.RS_WKK }, StringSplitOptions.None));
                        // Because idx is the last occurrence, idx 0 means the wildcard at the
                        // start is the only one. If the criteria is the wildcard followed by
                        // "north", a name matches when it ends with "north", ignoring case.
                        if (idx == 0) // wkk at start
                            return p.Name.EndsWith(sz, StringComparison.CurrentCultureIgnoreCase);
                        else if (idx == searchCriteria.Length - 1) //wkk at end
                            return p.Name.StartsWith(sz, StringComparison.CurrentCultureIgnoreCase);

                        // Split keeps empty strings where wildcards stand at the ends or next to
                        // each other; ContainsPartsInOrder skips those.
                        return ContainsPartsInOrder(p.Name, searchCriteria.Split(new[] { Properties.Resource.RS_WKK }, StringSplitOptions.None));
                    }
                    else
                    {
                        // Case-insensitive substring test; -1 from IndexOf means the criteria is
                        // not in the name.
                        return p.Name.IndexOf(searchCriteria.ToLower(), StringComparison.CurrentCultureIgnoreCase) != -1;
                    }
                });

            if (IsDemandTarif)
            {
                return this.GetDemandTariffViewModelList(tariffs);
            }
            else
            {
                return this.GetProductionTariffViewModelList(tariffs);
            }
        }

        /// <summary>
        /// Production mode delegates to GetProductionFieldInfos. Demand mode builds eight field
        /// descriptions with their own fixed Guid Ids. ID, IsUserDefined and UpdatedAt cannot be
        /// shown by the user; Name, utility company, customer type and City_1 are shown by default.
        /// </summary>
        public List<ProductFieldInfo> GetFieldInfos()
        {
            if (!IsDemandTarif)
            {
                return GetProductionFieldInfos();
            }
            else
            {
                var view = new DbDemandTarifEditViewModel();
                var fieldInfos = new List<ProductFieldInfo>();

                fieldInfos.Add(new ProductFieldInfo() {   
                    FieldName = view.FieldName(vm => vm.Name), 
                    FieldDescription = Properties.Resource.RS_Name, 
                    CanUserViewField = true, 
                    ShowAsDefault = true, 
                    FieldType = typeof(String),
                    Id = new Guid("070441f2-51eb-4b9e-892f-608747a01144")
                });

                fieldInfos.Add(new ProductFieldInfo()
                {
                    FieldName = view.FieldName(vm => vm.UtilityCompanyName),
                    FieldDescription = Properties.Resource.RS_Energieversorger,
                    CanUserViewField = true,
                    ShowAsDefault = true,
                    FieldType = typeof(String),
                    Id = new Guid("7429aed8-2ab7-4e76-9965-8085763b4e9f")
                });

                fieldInfos.Add(new ProductFieldInfo()
                {
                    FieldName = view.FieldName(vm => vm.TypeOfCostumerToString), 
                    FieldDescription = Properties.Resource.RS_Verbrauchsart ,
                    CanUserViewField = true, 
                    ShowAsDefault = true, 
                    FieldType = typeof(String),
                    Id = new Guid("6d8cf149-79f1-4a6d-83fe-399523e9bf74")
                });

                fieldInfos.Add(new ProductFieldInfo()
                {
                    FieldName = view.FieldName(vm => vm.City_1),
                    FieldDescription = Properties.Resource.RS_Ort,
                    CanUserViewField = true,
                    ShowAsDefault = true,
                    FieldType = typeof(String),
                    Id = new Guid("97f38e43-4726-4f92-8d2a-ce46a5e789a5")
                });

                fieldInfos.Add(new ProductFieldInfo()
                {
                    FieldName = view.FieldName(vm => vm.CountryName),
                    FieldDescription = Properties.Resource.RS_Land ,
                    CanUserViewField = true,
                    ShowAsDefault = false,
                    FieldType = typeof(String),
                    Id = new Guid("dc002a90-b30b-423a-b6e6-49e96d8b7f3f")
                });

                fieldInfos.Add(new ProductFieldInfo()
                {
                    FieldName = view.FieldName(vm => vm.ID),
                    FieldDescription = "ID",
                    CanUserViewField = false,
                    ShowAsDefault = false,
                    FieldType = typeof(Guid),
                    Id = new Guid("5b36d7b1-14bd-4a21-9d53-9ab882ad7d88")
                });

                fieldInfos.Add(new ProductFieldInfo()
                {
                    FieldName = view.FieldName(vm => vm.IsUserDefined),
                    FieldDescription = Properties.Resource.RS_Eigener_Datensatz ,
                    CanUserViewField = false,
                    ShowAsDefault = false,
                    FieldType = typeof(Boolean),
                    Id = new Guid("17af57b3-b412-4497-adcd-ed16bb0dc558")
                    
                });

                fieldInfos.Add(new ProductFieldInfo()
                {
                    FieldName = view.FieldName(vm => vm.UpdatedAt),
                    FieldDescription = Properties.Resource.RS_Letzte_Aktualisierung ,
                    FieldDefault = DateTime.MinValue,
                    CanUserViewField = false,
                    ShowAsDefault = false,
                    FieldType = typeof(DateTime),
                    Id = new Guid("0d9528a9-0ee1-4c15-9adb-97e2664f72bf")
                });

                return fieldInfos;
            }
        }

        /// <summary>
        /// Lists countries that have at least one tariff of the current kind, ordered by stored
        /// name, with TranslatedCountries supplying each label. A country ID missing there throws
        /// KeyNotFoundException.
        /// </summary>
        public Dictionary<Guid, string> GetListableItemDict()
        {
            var countries = context.CountrySet.Where(t=> (t.Tariffs.Count > 0 && 
                                                         t.Tariffs.Any(t1=>t1.IsDemandTariff == this.IsDemandTarif))).Distinct().OrderBy(c => c.Name);
            var rtnValue = new Dictionary<Guid, String>();
            foreach (Country c in countries)
            {
                rtnValue.Add(c.ID, TranslatedCountries[c.ID]);
            }
            return rtnValue;
        }

        /// <summary>
        /// Builds an unsaved, editable, user-defined view model with a fresh ID. Nothing reaches
        /// the database until SaveViewModel, whose helpers create a new entity under this ID
        /// because no row has it yet.
        /// </summary>
        public IDbItem GetNewViewModel()
        {
            IDbItem rtnValue = null;
            if (IsDemandTarif)
            {
                rtnValue = new DbDemandTarifEditViewModel()
                {
                    ID = Guid.NewGuid(),
                    IsUserDefined = true,
                    IsReadOnly = false,
                    Name = Properties.Resource.RS_Neuer_Tarif
                };
            }
            else
            {
                rtnValue = new ProductionTariffViewModel()
                {
                    ID = Guid.NewGuid(),
                    IsUserDefined = true,
                    IsReadOnly = false,
                    Name = Properties.Resource.RS_Neuer_Tarif
                };
            }
            return rtnValue;
        }

        /// <summary>
        /// Maps tariffs of the current kind one by one until the ID matches. Returns null when none
        /// matches, including when the ID belongs to the other tariff kind.
        /// </summary>
        public IDbItem GetViewModelById(Guid id)
        {
            IDbItem rtnValue =
                GetAll()
                        .FirstOrDefault(t => t.ID.Equals(id));
            return rtnValue;
        }

        /// <summary>
        /// Asks the repository whether this tariff ID is a favorite.
        /// </summary>
        public Boolean IsItemInFavorites(Guid itemId)
        {
            return FavoritesRepo.IsTarifInFavorites(itemId);
        }

        /// <summary>
        /// Asks the repository whether the country ID is a favorite.
        /// </summary>
        public Boolean IsListableItemInFavorites(Guid listableItemId)
        {
            return FavoritesRepo.IsCountryInFavorites(listableItemId);
        }

        /// <summary>
        /// Removes the tariff from the country's favorites in the repository.
        /// </summary>
        public void RemoveItemFromFavorites(Guid listableItemId, Guid ItemId)
        {
            FavoritesRepo.RemoveTarif(listableItemId, ItemId);
        }

        /// <summary>
        /// Removes the country from the favorites in the repository.
        /// </summary>
        public void RemoveListableItemFromFavorites(Guid listableItemId)
        {
            FavoritesRepo.RemoveCountry(listableItemId);
        }

        /// <summary>
        /// Dispatches on runtime type. Each helper already calls SaveChanges; this final call
        /// commits whatever is still pending, and for any other type it is the only thing that
        /// runs.
        /// </summary>
        public void SaveViewModel(IDbItem viewModel)
       {
           if (viewModel is DbDemandTarifEditViewModel)
           {
               SaveDemandTariffViewModel(viewModel as DbDemandTarifEditViewModel);
           }
           if (viewModel is ProductionTariffViewModel)
           {
               SaveProductionTariffViewModel(viewModel as ProductionTariffViewModel);
           }
           context.SaveChanges();
       }

        /// <summary>
        /// Returns the tracked entity, or null when no tariff has the ID.
        /// </summary>
        public QuareTix.PV.Contracts.Model.Tariff GetTariffById(Guid id)
        {
            return context.Tariffs.Where(t => t.ID.Equals(id)).FirstOrDefault();
        }

        #endregion


        #region private methodes


        /// <summary>
        /// Because predicate is a compiled delegate, not an expression, the filter runs in memory
        /// over every tariff row read from the context. The sequence is deferred, so the rows are
        /// read when the caller enumerates.
        /// </summary>
        private IEnumerable<QuareTix.PV.Contracts.Model.Tariff> GetFilteredTariffs(Func<QuareTix.PV.Contracts.Model.Tariff, Boolean> predicate)
        {
            var tariffs = context.Tariffs.AsEnumerable().Where(predicate);
            return tariffs.Select(t => t);
        }

        /// <summary>
        /// Checks that the non-empty parts appear in name in the given order, without overlapping
        /// and ignoring case. For "Solar Tariff North" with parts "", "tar", "north": "tar" is
        /// found at 6, so the search moves to 9, and "north" is found at 13, giving true. The order
        /// "north", "tar" gives false. All-empty parts give true.
        /// </summary>
        private static Boolean ContainsPartsInOrder(String name, String[] parts)
        {
            int pos = 0;
            foreach (var part in parts)
            {
                if (part.Length == 0)
                    continue;
                pos = name.IndexOf(part, pos, StringComparison.CurrentCultureIgnoreCase);
                if (pos == -1)
                    return false;
                pos += part.Length;
            }
            return true;
        }

        /// <summary>
        /// Updates the tariff with the view model's ID, or creates one under that ID. IsUserDefined
        /// is set only on creation, before the mapping runs. Prices are written only into concepts
        /// already attached to realItem, always into the first range value of each.
        /// </summary>
        private void SaveDemandTariffViewModel(DbDemandTarifEditViewModel demandTariffViewModel)
        {
            var realItem = context.Tariffs.Where(t => t.ID.Equals(demandTariffViewModel.ID)).FirstOrDefault();
            if (realItem == null)
            {
                realItem = context.NewDemandTarif(demandTariffViewModel.ID);
                realItem.IsUserDefined = demandTariffViewModel.IsUserDefined;
            }
            AutoMapper.Mapper.CreateMap<DbDemandTarifEditViewModel, QuareTix.PV.Contracts.Model.Tariff>();
            // Mapping onto the existing realItem updates the tracked entity in place instead of
            // creating a detached copy.
            realItem = AutoMapper.Mapper.Map<DbDemandTarifEditViewModel, QuareTix.PV.Contracts.Model.Tariff>(demandTariffViewModel, realItem);
            // Utility company and state are looked up by the stored IDs; an ID with no matching
            // row sets the reference to null.
            realItem.UtilityCompany = context.UtilityCompanies.Where(uc => uc.ID.Equals(demandTariffViewModel.UtilityCompanyId)).FirstOrDefault();
            realItem.State = context.States.Where(s => s.ID.Equals(demandTariffViewModel.StateId)).FirstOrDefault();
            realItem.City = demandTariffViewModel.City_1;
            realItem.TypeOfCustomer = (int)demandTariffViewModel.TypeOfCostumer;
            foreach (TariffConcept concept in realItem.TariffConcepts)
            {
                // A concept with no range values leaves rangeValue null, and the assignment below
                // then throws NullReferenceException.
                TariffRangeValue rangeValue = concept.TariffRangeValues.FirstOrDefault();
                switch (concept.Concept)
                {
                    case (int)DemandTariffConcept.Base:
#pragma warning disable 612
                        rangeValue.Value = demandTariffViewModel.BaseTariff;
#pragma warning restore 612
                        break;
                    case (int)DemandTariffConcept.Demand:
#pragma warning disable 612
                        rangeValue.Value = demandTariffViewModel.DemandTariff;
#pragma warning restore 612
                        break;
                    case (int)DemandTariffConcept.Energy:
#pragma warning disable 612
                        rangeValue.Value = demandTariffViewModel.EnergyTariff;
#pragma warning restore 612
                        break;
                }
            }
            // Local time and the OS user name are recorded on every save.
            realItem.UpdatedAt = DateTime.Now;
            realItem.UpdatedBy = Environment.UserName;
            context.SaveChanges();
        }

        /// <summary>
        /// Finds or creates the tariff, maps the view model onto it, and rebuilds the concepts from
        /// scratch. Existing concepts are deleted and committed first. Then a new concept is added
        /// for each sub-tariff that has range values, in the order consumption, generation,
        /// feed-in. A sub-tariff with an empty range list ends up with no stored concept.
        /// </summary>
        private void SaveProductionTariffViewModel(ProductionTariffViewModel productionTariffViewModel)
        {
            QuareTix.PV.Contracts.Model.Tariff realItem = context.Tariffs.Where(t => t.ID.Equals(productionTariffViewModel.ID)).FirstOrDefault();
            if (realItem == null)
            {
                realItem = context.NewProductionTarif(productionTariffViewModel.ID);
            }
            AutoMapper.Mapper.CreateMap<ProductionTariffViewModel, QuareTix.PV.Contracts.Model.Tariff>();
            realItem = AutoMapper.Mapper.Map<ProductionTariffViewModel, QuareTix.PV.Contracts.Model.Tariff>(productionTariffViewModel, realItem);
            realItem.City = productionTariffViewModel.City;

            realItem.UtilityCompany = context.UtilityCompanies.FirstOrDefault(uc => uc.ID == new Guid("00000000-0000-0000-0000-000000000000"));
            realItem.State = context.States.Where(s => s.ID.Equals(productionTariffViewModel.StateID)).FirstOrDefault();
            // Production tariffs always store customer type 0.
            realItem.TypeOfCustomer = 0;
            // ToArray takes a snapshot so the tariff's concept collection can be changed while the
            // snapshot is looped over. Remove detaches each concept from the tariff, and
            // DeleteObject marks it for deletion.
            var concepts = realItem.TariffConcepts.ToArray();
            foreach (var item in concepts)
            {
                realItem.TariffConcepts.Remove(item);
                context.DeleteObject(item);
            }
            // Commits the deletions before the new concepts are attached.
            context.SaveChanges();
            TariffConcept concept = null;
            if(productionTariffViewModel.ConsumptionTariff.RangeValues.Count > 0)
            {
                concept = new TariffConcept();
                concept.ID = Guid.NewGuid();
                concept.TariffUnit = productionTariffViewModel.ConsumptionTariff.TariffUnit;
                concept.IsExpense_ = productionTariffViewModel.ConsumptionTariff.IsExpense;
                // The concept kind comes from the sub-tariff's own TariffConcept property.
                concept.Concept = (int)productionTariffViewModel.ConsumptionTariff.TariffConcept;
                // The view model holds the localized unit text. This maps it back to the stored
                // key and replaces the value set a few lines above; text that matches no unit
                // gives null.
                concept.TariffUnit = GetRelocalizedTariffUnit(productionTariffViewModel.ConsumptionTariff.TariffUnit);
                realItem.TariffConcepts.Add(concept);
                foreach (var item in productionTariffViewModel.ConsumptionTariff.RangeValues)
                {
                    var rangeValue = new TariffRangeValue();
                    // Every range value gets a new ID on each save, so range IDs change even when
                    // the rows are unchanged.
                    rangeValue.ID = Guid.NewGuid();
                    rangeValue.Key = item.Key;
                    rangeValue.Value = item.Value;
                    rangeValue.Range = item.Range;
                    concept.TariffRangeValues.Add(rangeValue);
                }
            }
            if (productionTariffViewModel.GenerationTariff.RangeValues.Count > 0)
            {
                concept = new TariffConcept();
                concept.ID = Guid.NewGuid();
                concept.TariffUnit = productionTariffViewModel.GenerationTariff.TariffUnit;
                concept.IsExpense_ = productionTariffViewModel.GenerationTariff.IsExpense;
                concept.Concept = (int)productionTariffViewModel.GenerationTariff.TariffConcept;
                // Same reverse unit mapping as for consumption.
                concept.TariffUnit = GetRelocalizedTariffUnit(productionTariffViewModel.GenerationTariff.TariffUnit);
                realItem.TariffConcepts.Add(concept);
                foreach (var item in productionTariffViewModel.GenerationTariff.RangeValues)
                {
                    var rangeValue = new TariffRangeValue();
                    rangeValue.ID = Guid.NewGuid();
                    rangeValue.Key = item.Key;
                    rangeValue.Value = item.Value;
                    rangeValue.Range = item.Range;
                    concept.TariffRangeValues.Add(rangeValue);
                }
            }
            if (productionTariffViewModel.FeedInTariff.RangeValues.Count > 0)
            {
                concept = new TariffConcept();
                concept.ID = Guid.NewGuid();
                concept.TariffUnit = productionTariffViewModel.FeedInTariff.TariffUnit;
                concept.IsExpense_ = productionTariffViewModel.FeedInTariff.IsExpense;
                concept.Concept = (int)productionTariffViewModel.FeedInTariff.TariffConcept;
                // Same reverse unit mapping as for consumption.
                concept.TariffUnit = GetRelocalizedTariffUnit(productionTariffViewModel.FeedInTariff.TariffUnit);
                realItem.TariffConcepts.Add(concept);
                foreach (var item in productionTariffViewModel.FeedInTariff.RangeValues)
                {
                    var rangeValue = new TariffRangeValue();
                    rangeValue.ID = Guid.NewGuid();
                    rangeValue.Key = item.Key;
                    rangeValue.Value = item.Value;
                    rangeValue.Range = item.Range;
                    concept.TariffRangeValues.Add(rangeValue);
                }
            }
            realItem.UpdatedAt = DateTime.Now;
            realItem.UpdatedBy = Environment.UserName;
            context.SaveChanges();
        }

        /// <summary>
        /// Turns a stored unit key into its localized label. TryGetValue leaves rtnValue null when
        /// the key is unknown, and a null key throws ArgumentNullException.
        /// </summary>
        protected String GetLocalizedTariffUnit(String toTranslate)
        {
            String rtnValue = String.Empty;
            var Units = GetTarifUnits();
            Units.TryGetValue(toTranslate, out rtnValue);
            return rtnValue;
        }

        /// <summary>
        /// Reverse lookup by label. With no match, FirstOrDefault returns a default pair whose Key
        /// is null. If two keys shared a label, the first one enumerated would win.
        /// </summary>
        protected String GetRelocalizedTariffUnit(String toRetranslate)
        {
           String rtnValue = String.Empty;
            var Units = GetTarifUnits();
            var t = Units.FirstOrDefault(k => k.Value.Equals(toRetranslate));
            return t.Key;
        }

        /// <summary>
        /// Builds a new map from the two stored unit keys to their resource texts on each call.
        /// GetLocalizedTariffUnit and GetRelocalizedTariffUnit use it in opposite directions.
        /// </summary>
        protected Dictionary<String, String> GetTarifUnits()
        {
            Dictionary<String, String> rtnValue = new Dictionary<String,string>();
            rtnValue.Add("ct/kWh", Properties.Resource.RS_Monat);
            rtnValue.Add("EUR/kW",Properties.Resource.RS_Jahr);
            return rtnValue;
        }

        #endregion

    }
}
