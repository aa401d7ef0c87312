namespace QuareTix.PV.Calculation
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Linq;
    using QuareTix.Common;
    using QuareTix.PV.Contracts;
    using QuareTix.PV.Contracts.Model;
    using QuareTix.PV.DB;
    using QuareTix.PV.ViewModels;
    using AutoMapper;

    /// <summary>
    /// Provides PVModule services.
    /// </summary>
    public class PvModuleService : ProductService, IPvModuleService
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="PvModuleService" /> class.
        /// </summary>
        public PvModuleService()
        {
            // Makes repository queries through this service load the cell type along with the
            // module.
            IncludesDictionary.Add(this.RefName<Products_PVModule>(pv => pv.PV_CellType));
        }

        /// <summary>
        /// Gets the pv module from id.
        /// </summary>
        /// <param name="id">The id.</param>
        public Products_PVModule GetPvModuleFromId(Guid id)
        {
            return
                Context.Products.OfType<Products_PVModule>().Include(s => s.Company).Include(s => s.PV_CellType).FirstOrDefault(e => e.ID.Equals(id));
        }

        /// <summary>
        /// Get DB Basic Data View Model
        /// </summary>
        /// <param name="id">The id.</param>
        public DBBasicDataViewModel GetDBBasicDataViewModel(Guid id)
        {
            // A product loaded from the project file takes precedence over the database. The id is
            // used only when there is no such product.
            var entity = this.ProductFromProjectFile as Products_PVModule;
            if (entity == null)
            {
                var repository = new ProductRepository(this.Context, this.IncludesDictionary);
                var spec = new PvModuleSpecification { ProductId = id };
                // First throws when no module matches the id. GetPvModuleViewModelForId uses
                // FirstOrDefault instead and then fails later on null.
                entity = repository.GetBySpec<Products_PVModule>(spec).First();
            }

            return base.GetDBBasicDataViewModel(entity);
        }

        /// <summary>
        /// Calculates the brutto area.
        /// </summary>
        /// <param name="dbPvModuleViewModel">The db PV module view model.</param>
        public void CalculateBruttoArea(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var calculater = new PVModuleCalculator(dbPvModuleViewModel);
            dbPvModuleViewModel.BruttoFlaeche = (double)calculater.CalculateBezugsflaeche();
        }

        /// <summary>
        /// Calculates the efficiency.
        /// </summary>
        /// <param name="dbPvModuleViewModel">The db PV module view model.</param>
        public void CalculateEfficency(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var calculater = new PVModuleCalculator(dbPvModuleViewModel);
            var efficiency = calculater.BerechneWirkungsGrad();
            dbPvModuleViewModel.ModuleEfficiency = (double)efficiency;
            dbPvModuleViewModel.FillFactorStc = calculater.GetFfStc() * 100;
        }

        /// <summary>
        /// Calculates the part load operation.
        /// </summary>
        /// <param name="vm">The vm.</param>
        /// <param name="errorList">The error list.</param>
        public void CalculatePartLoadOperation(DbPvModuleViewModel vm, Dictionary<string, string> errorList)
        {
            var calculator = new PVModuleCalculator(vm);
            // The 2D model is used only when Is2DModelPossible has already been set, which is done
            // in the Is2DModelPossible method. Otherwise the fallback part-load values are
            // computed.
            if (vm.StandardPartLoadOperation)
            {
                if (vm.Is2DModelPossible)
                {
                    // Converts the coefficients to relative values per kelvin before the 2D fit.
                    // Both divisions need a nonzero open-circuit voltage and short-circuit
                    // current. For example, 120 over 37.5 over 1000 gives 0.0032.
                    double delta_v = (double)vm.VoltageCoefficient / (double)vm.OpenCircuitVoltage / 1000.0;
                    double delta_i = (double)vm.CurrentCoefficient / (double)vm.ShortCircuitCurrent / 1000.0;
                    calculator.Berechne2DParameter(ref errorList, delta_v, delta_i, vm.CellCount);
                }
                else
                {
                    calculator.BerechneTeilLastwerte(ref errorList);
                }
            }
        }

        /// <summary>
        /// Calculates the part load values.
        /// </summary>
        /// <param name="dbPvModuleViewModel">The db PV module view model.</param>
        public void CalculatePartLoadValues(DbPvModuleViewModel dbPvModuleViewModel)
        {
            // With a 2D model the part-load fill factor and efficiency come from the 2D fit, so
            // they are not overwritten here.
            if (!dbPvModuleViewModel.Is2DModelPossible)
            {
                var calculator = new PVModuleCalculator(dbPvModuleViewModel);

                dbPvModuleViewModel.FillFactorStc = calculator.GetFfStc() * 100;
                dbPvModuleViewModel.FillFactorPartLoad = calculator.GetFfTl();
                dbPvModuleViewModel.Eta_PartLoad = calculator.GetEtaTl();
            }
        }


        /// <summary>
        /// Check if 2D possible
        /// </summary>
        /// <param name="dbPvModuleViewModel">The db PV module view model.</param>
        public void Is2DModelPossible(DbPvModuleViewModel dbPvModuleViewModel)
        {
            // berechnung ob zweidimensionales Kennfeld möglich ist
            var pvm = new PVModuleCalculator(dbPvModuleViewModel);
            // When standard part-load operation is off, the flag keeps its previous value.
            if (dbPvModuleViewModel.StandardPartLoadOperation)
            {
                dbPvModuleViewModel.Is2DModelPossible = pvm.Is2DModelPossible(dbPvModuleViewModel.CellCount);
            }
        }

        /// <summary>
        /// Calculates the u od t.
        /// </summary>
        /// <param name="dbPvModuleViewModel">The db PV module view model.</param>
        public void CalculateUodT(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var pvm = new PVModuleCalculator(dbPvModuleViewModel);
            if (dbPvModuleViewModel.IsUocdTProz)
            {
                // Exactly one side of each temperature-coefficient pair is treated as the input,
                // chosen by the percent flag. The calculator receives 0 for the side it is to
                // derive.
                dbPvModuleViewModel.VoltageCoefficient = (double)pvm.DUocdTBerechnen(0, dbPvModuleViewModel.UocdT.ToFloat());
            }
            else
            {
                dbPvModuleViewModel.UocdT = (double)pvm.DUocdTBerechnen(dbPvModuleViewModel.VoltageCoefficient.ToFloat(), 0);
            }
        }

        /// <summary>
        /// Calculates the Idc/dT.
        /// </summary>
        /// <param name="dbPvModuleViewModel">The db PV module view model.</param>
        public void CalculatedIscdT(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var pvm = new PVModuleCalculator(dbPvModuleViewModel);
            if (dbPvModuleViewModel.IsIscdTProz)
            {
                // Same scheme as CalculateUodT: the percent flag decides whether the absolute or
                // the relative current coefficient is the input.
                dbPvModuleViewModel.CurrentCoefficient = (double)pvm.DIscdTBerechnen(0, dbPvModuleViewModel.IscdT.ToFloat());
            }
            else
            {
                dbPvModuleViewModel.IscdT = (double)pvm.DIscdTBerechnen(dbPvModuleViewModel.CurrentCoefficient.ToFloat(), 0);
            }
        }


        /// <summary>
        /// Gets the available cell types.
        /// </summary>
        public ObservableCollection<KeyValuePair<Guid, string>> GetAvailableCellTypes()
        {
            var cellTypes = new PVCellTypNames();

            // copy items into observableCollection
            var result = new ObservableCollection<KeyValuePair<Guid, string>>();
            foreach (KeyValuePair<Guid, string> kvp in cellTypes)
            {
                result.Add(kvp);
            }

            return result;
        }



        /// <summary>
        /// Gets the pv module view model for id.
        /// </summary>
        /// <param name="id">The id.</param>
        public DbPvModuleViewModel GetPvModuleViewModelForId(Guid id)
        {
            var entity = this.ProductFromProjectFile as Products_PVModule;
            if (entity == null)
            {
                var repository = new ProductRepository(this.Context, this.IncludesDictionary);
                var spec = new PvModuleSpecification { ProductId = id };
                entity = repository.GetBySpec<Products_PVModule>(spec).FirstOrDefault();
            }

            // Creates the map on every call through the static AutoMapper configuration.
            Mapper.CreateMap<Products_PVModule, DbPvModuleViewModel>();
            var dto = Mapper.Map<Products_PVModule, DbPvModuleViewModel>(entity);

            dto.NumericEditViewModels = new Dictionary<string, NumericEditViewModel>();

            this.GetAvailableCellTypes().ToList().ForEach(kvp => dto.AvailableCellTypes.Add(kvp));

            // The selected cell type is kept as an ID for the view, so a module without a cell
            // type throws here.
            dto.PV_CellTypeID = entity.PV_CellType.ID;
            var fields = this.GetFieldInfoForType(typeof(Products_PVModule));

            // One edit descriptor per field, keyed by field name. A duplicate field name throws on
            // Add.
            foreach (ProductFieldInfo f in fields)
            {
                var nevm = new NumericEditViewModel
                {
                    FieldDescriptionWithUnit = f.FieldDescriptionWithUnit,
                    FieldFactor = f.FieldFaktor,
                    FieldName = f.FieldName,
                    FieldMask = f.FieldMask,
                    Max = f.FieldMax.ToFloat(),
                    Min = f.FieldMin.ToFloat(),
                    FieldType = f.FieldType
                };

                dto.NumericEditViewModels.Add(nevm.FieldName, nevm);
            }

            dto.CurrentCoefficient = dto.CurrentCoefficient;
            // Stored as fractions; scaled to percent for editing here and divided back by 100 in
            // SaveViewModel. A field scaled here but not divided there, or the reverse, changes
            // its stored value by a factor of 100 on every load and save.
            dto.EpsilonEmisson = dto.EpsilonEmisson * 100;
            dto.AlphaAbsorption = dto.AlphaAbsorption * 100;
            dto.IncreaseU0 = dto.IncreaseU0 * 100;
            // Always shown as 100 regardless of the stored value, and SaveViewModel does not scale
            // it back.
            dto.Eta1000Stc = 100;
            dto.IAM = dto.IAM * 100;
            dto.OutputpowerCoefficient = dto.OutputpowerCoefficient * 100;
            
            // The order matters: part-load values and efficiency are derived after the brutto
            // area, and both CalculatePartLoadValues and CalculateEfficency set FillFactorStc. The
            // later call is the one that stays.
            this.CalculateBruttoArea(dto);
            this.CalculatePartLoadValues(dto);
            this.CalculateEfficency(dto);
            this.CalculateUodT(dto);
            this.CalculatedIscdT(dto);
            this.SetSplineValues(dto);

            return dto;
        }

        /// <summary>
        /// Saves the db basic data view model.
        /// </summary>
        /// <param name="dbBasicDataViewModel">The db basic data view model.</param>
        public void SaveDbBasicDataViewModel(DBBasicDataViewModel dbBasicDataViewModel)
        {
            var repository = new ProductRepository(this.Context, this.IncludesDictionary);
            var spec = new PvModuleSpecification { ProductId = dbBasicDataViewModel.ID };
            // If no module matches the ID, a null entity is passed on.
            var entity = repository.GetBySpec<Products_PVModule>(spec).FirstOrDefault();

            this.SetEntityValuesFromViewModel(entity, dbBasicDataViewModel);
        }

        /// <summary>
        /// Saves the PVModule view model.
        /// </summary>
        /// <param name="dbPvModuleViewModel">The db PV module view model.</param>
        public void SaveViewModel(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var repository = new ProductRepository(this.Context, this.IncludesDictionary);
            var spec = new PvModuleSpecification { ProductId = dbPvModuleViewModel.ID };
            var entity = repository.GetBySpec<Products_PVModule>(spec).FirstOrDefault();

            Mapper.CreateMap<DbPvModuleViewModel, Products_PVModule>();
            Mapper.Map(dbPvModuleViewModel, entity);

            // Percental values to absolute values, on the entity, so the view model keeps showing
            // percentages after the save.
            entity.ModuleEfficiency = entity.ModuleEfficiency / 100;
            entity.EpsilonEmisson = entity.EpsilonEmisson / 100;
            entity.AlphaAbsorption = entity.AlphaAbsorption / 100;
            entity.IAM = entity.IAM / 100;
            entity.OutputpowerCoefficient = entity.OutputpowerCoefficient / 100;
            entity.IncreaseU0 = entity.IncreaseU0 / 100;

            // The mapper copies only the cell type ID from the view model, so the navigation
            // property is compared and replaced here. If no cell type has the chosen ID, the
            // entity's cell type becomes null.
            if (!entity.PV_CellType.ID.Equals(dbPvModuleViewModel.PV_CellTypeID))
            {
                var cellRepository = new GenericRepository<PV_CellType>(this.Context);
                var cellType = cellRepository.GetAll().Where(c => c.ID.Equals(dbPvModuleViewModel.PV_CellTypeID)).FirstOrDefault();

                entity.PV_CellType = cellType;
            }
        }

        /// <summary>
        /// Sets the spline values.
        /// </summary>
        /// <param name="dbPvModuleViewModel">The db PV module view model.</param>
        public void SetSplineValues(DbPvModuleViewModel dbPvModuleViewModel)
        {
            dbPvModuleViewModel.EtaPointsSpline.Clear();
            // Fills 100 points where both values equal the index, from 0 to 99. Existing points
            // are cleared first so repeated calls do not append.
            for (int i = 0; i < 100; i++)
            {
                dbPvModuleViewModel.EtaPointsSpline.Add(new TupelViewModel<double, double> { Value1 = i, Value2 = i });
            }
        }

        /// <summary>
        /// Validates the part load values.
        /// </summary>
        /// <param name="dbPvModuleViewModel">The db PV module view model.</param>
        /// <param name="errorList">The error list.</param>
        public void ValidatePartLoadValues(DbPvModuleViewModel dbPvModuleViewModel, Dictionary<string, string> errorList)
        {
            var verificator = new PVModuleVerification(dbPvModuleViewModel);

            // Temperature coefficients are checked before the STC point. Both checks add to the
            // caller's list.
            verificator.CheckTemperaturKoeffizienten(ref errorList);
            verificator.CheckStcPunkt(ref errorList);
        }

        /// <summary>
        /// Validates the pv module view model.
        /// </summary>
        /// <param name="dbPvModuleViewModel">The db PV module view model.</param>
        public Dictionary<string, string> ValidatePvModuleViewModel(DbPvModuleViewModel dbPvModuleViewModel)
        {
            var errorList = new Dictionary<string, string>();

            var verificator = new PVModuleVerification(dbPvModuleViewModel);

            // Returns the same dictionary whether or not errors were found. An empty result means
            // the module passed the checks.
            verificator.CheckModules(errorList); //Überprüft die Parameter des aktuelle eingegebenen PV - Generator

            if (errorList.Count > 0)
            {
                return errorList;
            }

            return errorList;
        }
    }
}
