/*
 * Loads a PV module product, maps it into a DbPvModuleViewModel, and writes edits back onto the
 * entity. A product already held from the project file is used first; otherwise the module is
 * fetched from the database by a PvModuleSpecification on its ID. On load, several stored
 * fractions are multiplied by 100 for editing, and derived values are filled in by
 * PVModuleCalculator. SaveViewModel divides the same fields by 100 again. Validation is delegated
 * to PVModuleVerification, which collects messages in a string dictionary.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Data.EntityClient;
using System.Data.Objects;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using AutoMapper;
using QuareTix.PV.DB;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Serialization;
using PVCellTypNames = QuareTix.PV.Contracts.Model.PVCellTypNames;


namespace QuareTix.PV.Calculation
{
    public class PvModuleService_ : ProductService, IPvModuleService, IDbItemSelctionService
    {
        public PvModuleService_()
        {
            // Every ProductRepository built here receives IncludesDictionary. The load and save
            // paths both dereference PV_CellType on the fetched module.
            IncludesDictionary.Add(this.RefName<Products_PVModule>(c => c.PV_CellType));
        }

        public DBBasicDataViewModel GetDBBasicDataViewModel(Guid id)
        {
            // The id is only used when no Products_PVModule comes from the project file; a product
            // of another type also counts as absent.
            var product = ProductFromProjectFile as Products_PVModule;

            if (product == null)
            {
                var repository = new DB.ProductRepository(Context, IncludesDictionary);
                PvModuleSpecification spec = new PvModuleSpecification
                {
                    ProductId = id
                };
                // First throws InvalidOperationException when no module matches the id, so this
                // overload needs an existing product.
                product = repository.GetBySpec<Products_PVModule>(spec).First();
            }
            return base.GetDBBasicDataViewModel(product);
        }

        /// <summary>
        /// Each Calculate method wraps the passed view model in a new PVModuleCalculator and writes
        /// the result back onto that same view model.
        /// </summary>
        public void CalculateBruttoArea(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var calculator = new PVModuleCalculator(dbPvModuleViewModel);
            dbPvModuleViewModel.BruttoFlaeche = calculator.CalculateBezugsflaeche();
        }

        public void CalculateEfficency(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var calculator = new PVModuleCalculator(dbPvModuleViewModel);

            float wirkungsgrad = calculator.BerechneWirkungsGrad();
            dbPvModuleViewModel.ModuleEfficiency = wirkungsgrad;
        }

        /// <summary>
        /// Part-load values are only computed when StandardPartLoadOperation is set; any messages
        /// go into the caller's errorList.
        /// </summary>
        public void CalculatePartLoadOperation(DbPvModuleViewModel dbPvModuleViewModel, Dictionary<string, string> errorList)
        {
            var calculator = new PVModuleCalculator(dbPvModuleViewModel);
            
            if (dbPvModuleViewModel.StandardPartLoadOperation)
            {
                calculator.BerechneTeilLastwerte(ref errorList);
            }
        }

        public void CalculatePartLoadValues(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var calculator = new PVModuleCalculator(dbPvModuleViewModel);
            // Only the STC fill factor is turned into a percentage, so 0.75 is shown as 75; the
            // part-load fill factor and eta are stored as returned.
            dbPvModuleViewModel.FillFactorStc = calculator.GetFfStc() * 100;
            dbPvModuleViewModel.FillFactorPartLoad = calculator.GetFfTl();
            dbPvModuleViewModel.Eta_PartLoad = calculator.GetEtaTl();
        }

        public void CalculateUodT(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var calculator = new PVModuleCalculator(dbPvModuleViewModel);
            // IsUocdTProz picks the direction. When it is set, UocdT is the input and
            // VoltageCoefficient is derived, with 0 passed for the coefficient argument. Otherwise
            // the coefficient is the input and UocdT is derived, with 0 passed for the UocdT
            // argument.
            if (dbPvModuleViewModel.IsUocdTProz)
            {
                dbPvModuleViewModel.VoltageCoefficient = calculator.DUocdTBerechnen(0, dbPvModuleViewModel.UocdT.ToFloat());
            }
            else
            {
                //Spannung
                dbPvModuleViewModel.UocdT = calculator.DUocdTBerechnen(dbPvModuleViewModel.VoltageCoefficient.ToFloat(), 0);
            }
        }

        public void CalculatedIscdT(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var calculator = new PVModuleCalculator(dbPvModuleViewModel);
            // Same two-way rule as CalculateUodT: IsIscdTProz decides whether CurrentCoefficient
            // or IscdT is the derived value.
            if (dbPvModuleViewModel.IsIscdTProz)
            {
                dbPvModuleViewModel.CurrentCoefficient = calculator.DIscdTBerechnen( 0, dbPvModuleViewModel.IscdT.ToFloat());
            }
            else
            {
                //Strom
                dbPvModuleViewModel.IscdT = calculator.DIscdTBerechnen(dbPvModuleViewModel.CurrentCoefficient.ToFloat(), (float)0);
            }
        }

        public ObservableCollection<KeyValuePair<Guid, string>> GetAvailableCellTypes()
        {
            var cellTypesNames = new PVCellTypNames();
            var cellTypes = new ObservableCollection<KeyValuePair<Guid, string>>();

            // Copies each Guid/name pair in the order PVCellTypNames enumerates them.
            foreach (var available in cellTypesNames)
            {
                cellTypes.Add(available);
            }

            return cellTypes;
        }

        public DbPvModuleViewModel GetPvModuleViewModelForId(System.Guid id)
        {
            var product = ProductFromProjectFile as Products_PVModule;

            if (product == null)
            {
                var repository = new DB.ProductRepository(Context, IncludesDictionary);
                PvModuleSpecification spec = new PvModuleSpecification
                {
                    ProductId = id
                };
                // FirstOrDefault returns null when nothing matches. product.PV_CellType.ID is read
                // below, so a module with a cell type must exist for the id.
                product = repository.GetBySpec<Products_PVModule>(spec).FirstOrDefault();
            }

            
            // The static AutoMapper map is recreated on every load, just before it is used.
            Mapper.CreateMap<Products_PVModule, DbPvModuleViewModel>();
            var dto = Mapper.Map<Products_PVModule, DbPvModuleViewModel>(product);

            // One NumericEditViewModel is created per field info, keyed by FieldName;
            // Dictionary.Add throws ArgumentException if two field infos share a name.
            dto.NumericEditViewModels = new Dictionary<string, NumericEditViewModel>();
            GetAvailableCellTypes().ToList().ForEach(kvp => dto.AvailableCellTypes.Add(kvp));

            dto.PV_CellTypeID = product.PV_CellType.ID;

            var fieldinfoList =  this.GetFieldInfoForType(typeof (Products_PVModule));

            foreach (var fieldinfo in fieldinfoList)
            {
                var nevm = new NumericEditViewModel
                {
                    FieldDescriptionWithUnit = fieldinfo.FieldDescriptionWithUnit,
                    FieldFactor = fieldinfo.FieldFaktor,
                    FieldName = fieldinfo.FieldName,
                    FieldMask = fieldinfo.FieldMask,
                    Max = fieldinfo.FieldMax.ToFloat(),
                    Min = fieldinfo.FieldMin.ToFloat(),
                    FieldType = fieldinfo.FieldType,                   
                };

                dto.NumericEditViewModels.Add(nevm.FieldName, nevm);
            }

            dto.CurrentCoefficient = dto.CurrentCoefficient;
            // The stored fractions become percentages for editing; for example, an AlphaAbsorption
            // of 0.9 is shown as 90. SaveViewModel divides these same fields by 100 before they
            // reach the entity.
            dto.EpsilonEmisson = dto.EpsilonEmisson *100;
            dto.AlphaAbsorption = dto.AlphaAbsorption *100;
            dto.IncreaseU0 = dto.IncreaseU0 *100;
            // Eta1000Stc is set to 100 on every load, whatever the entity holds.
            dto.Eta1000Stc = 100;

            dto.IAM = dto.IAM*100;
            dto.OutputpowerCoefficient = dto.OutputpowerCoefficient*100;

            // The derived values are calculated after the percentage scaling above, so the
            // calculator sees the scaled view model.
            CalculateBruttoArea(dto);

            CalculatePartLoadValues(dto);
            CalculateEfficency(dto);
            CalculateUodT(dto);
            CalculatedIscdT(dto);
            SetSplineValues(dto);
            
            return dto;
        }

        public void SaveDbBasicDataViewModel(DBBasicDataViewModel dbBasicDataViewModel)
        {
            var repository = new DB.ProductRepository(Context, IncludesDictionary);
            PvModuleSpecification spec = new PvModuleSpecification
            {
                ProductId = dbBasicDataViewModel.ID
            };
            // The entity is changed in place through SetEntityValuesFromViewModel; nothing in this
            // method commits the context.
            var pvModule = repository.GetBySpec<Products_PVModule>(spec).FirstOrDefault();

            SetEntityValuesFromViewModel(pvModule, dbBasicDataViewModel);
        }

        public void SaveViewModel(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var repository = new DB.ProductRepository(Context, IncludesDictionary);
            PvModuleSpecification spec = new PvModuleSpecification
            {
                ProductId = dbPvModuleViewModel.ID
            };

            var pvModule = repository.GetBySpec<Products_PVModule>(spec).FirstOrDefault();

            Mapper.CreateMap<DbPvModuleViewModel, Products_PVModule>();
            // Maps onto the fetched entity instance instead of creating a new one, so the
            // repository's object receives the edited values.
            Mapper.Map(dbPvModuleViewModel, pvModule);

            // This reverses the *100 scaling done on load. It runs on the entity after mapping, so
            // the entity receives fractions, e.g. 85 becomes 0.85, and the view model keeps its
            // percentages. Module efficiency is included here although it is computed rather than
            // scaled on load.
            pvModule.ModuleEfficiency = pvModule.ModuleEfficiency / 100;
            pvModule.EpsilonEmisson = pvModule.EpsilonEmisson / 100;
            pvModule.AlphaAbsorption = pvModule.AlphaAbsorption / 100;
            pvModule.IAM = pvModule.IAM / 100;
            pvModule.OutputpowerCoefficient = pvModule.OutputpowerCoefficient / 100;
            pvModule.IncreaseU0 = pvModule.IncreaseU0 / 100;

            // The cell type is only replaced when the selected ID differs from the current one.
            // FirstOrDefault leaves PV_CellType null if no PV_CellType row has that ID.
            if (!pvModule.PV_CellType.ID.Equals(dbPvModuleViewModel.PV_CellTypeID))
            {
                var ptRepo = new GenericRepository<PV_CellType>(Context);

                var allPVCellTypes = ptRepo.GetAll();

                var desiredTyp =
                    allPVCellTypes.Where(c => c.ID.Equals(dbPvModuleViewModel.PV_CellTypeID)).FirstOrDefault();

                pvModule.PV_CellType = desiredTyp;
            }
        }

        /// <summary>
        /// Replaces any existing spline points with 100 points whose two values are equal: (0,0),
        /// (1,1) … (99,99).
        /// </summary>
        public void SetSplineValues(DbPvModuleViewModel dbPvModuleViewModel)
        {
            dbPvModuleViewModel.EtaPointsSpline.Clear();
            for (int i = 0; i < 100; i++)
            {
               dbPvModuleViewModel.EtaPointsSpline.Add(new TupelViewModel<double, double>{ Value1 = i, Value2 = i});
            }
        }

        public void ValidatePartLoadValues(DbPvModuleViewModel dbPvModuleViewModel, Dictionary<string, string> errorList)
        {
            // Both checks append to the same errorList; the temperature coefficients are checked
            // before the STC point.
            var validator = new PVModuleVerification(dbPvModuleViewModel);
            validator.CheckTemperaturKoeffizienten(ref errorList);
            validator.CheckStcPunkt(ref errorList);
        }

        /// <summary>
        /// Returns whatever CheckModules added; an empty dictionary means no messages were
        /// produced.
        /// </summary>
        public Dictionary<string, string> ValidatePvModuleViewModel(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var errordictionary = new Dictionary<string, string>();

            var calculator = new PVModuleVerification(dbPvModuleViewModel);

            calculator.CheckModules(errordictionary);

            if(errordictionary.Count > 0)
            {
                return errordictionary;
            }

            return errordictionary;
        }

        #region IDbItemSelectionService-Implementation

        /// <summary>
        /// Returns a new, empty dictionary on every call.
        /// </summary>
        public Dictionary<Guid, String> GetListableItemDict()
        {
            var sw  = new Stopwatch();
            sw.Start();
            var pvModuleTypeId = new Guid("ED6BAD94-FB74-49E7-BDB5-28AA08F5BF9D");
            var dict = new Dictionary<System.Guid, string>();

            // The as-cast yields null if Context is not a PvDbContext, and reading Connection on
            // it would then throw NullReferenceException.
            var dialerContext = (Context as PvDbContext);

            var connection = (EntityConnection) dialerContext.Connection;

            sw.Stop();
            var ms = sw.ElapsedMilliseconds;
            
            return dict;
        }

        public void AddItemToFavorites(Guid listableItemId, Guid itemId)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Reports false for every id.
        /// </summary>
        public bool IsListableItemInFavorites(Guid selectedListableItemId)
        {
            return false;
        }

        /// <summary>
        /// Reports false for every id.
        /// </summary>
        public bool IsItemInFavorites(Guid selectedListableItemId)
        {
            return false;
        }

        public void AddListableItemToFavorites(Guid listableItem)
        {
            throw new NotImplementedException();
        }

        public void RemoveItemFromFavorites(Guid listableItemId, Guid ItemId)
        {
            throw new NotImplementedException();
        }

        public void RemoveListableItemFromFavorites(Guid listableItemId)
        {
            throw new NotImplementedException();
        }

        public void SaveViewModel(IDbItem viewModel)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// GetAll() yields no items, so this returns null for every id.
        /// </summary>
        public IDbItem GetViewModelById(Guid id)
        {
            var item = GetAll().FirstOrDefault(p => p.Equals(id));

            return item;
        }

        public K CopyViewModel<K>(K source) where K : IDbItem
        {
            throw new NotImplementedException();
        }

        public void DeleteObject(Guid id)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// None of the filter arguments are applied; the result is the same as GetAll().
        /// </summary>
        public IEnumerable<IDbItem> GetAll(Guid listbleItemId, bool onlyFavorites, bool onlyUserDataSets, bool withNotAvailableProducts)
        {
            return GetAll();
        }

        /// <summary>
        /// Yields an empty sequence.
        /// </summary>
        public IEnumerable<IDbItem> GetAll()
        {
            return Enumerable.Empty<IDbItem>();
        }

        public IDbItem GetNewViewModel()
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Returns the same field info list that GetPvModuleViewModelForId turns into
        /// NumericEditViewModels.
        /// </summary>
        public List<ProductFieldInfo> GetFieldInfos()
        {
            return this.GetFieldInfoForType(typeof (Products_PVModule));
        }

        public void FillDataTable(DataTable dataTable)
        {

        }

        /// <summary>
        /// searchCriteria is not applied; the result is the same as GetAll().
        /// </summary>
        public IEnumerable<IDbItem> GetAll(string searchCriteria)
        {
            IEnumerable<IDbItem> allItems = GetAll();

            return allItems;
        }
        #endregion
    }

  
    
}
