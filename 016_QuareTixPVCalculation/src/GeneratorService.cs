/*
 * Loads generator products through GeneratorRepository, or from the product held in
 * ProductFromProjectFile, and turns them into either a calculation object (GeneratorDb2Calc) or an
 * edit view model (DBGeneratorViewModel). It also writes edited view models back onto the stored
 * entity. Both conversions sort the fuel consumption rows by load percentage and add a zero point
 * when exactly four rows exist. The edit view model also gets a 100-point spline of fuel amount
 * over load and one numeric edit entry per field from GetFieldInfoForType. Each call creates its
 * repositories on the shared Context.
 */
namespace QuareTix.PV.Calculation
{
    using QuareTix.Common;
    using QuareTix.PV.Contracts;
    using QuareTix.PV.Contracts.Model;
    using QuareTix.PV.DB;
    using QuareTix.PV.ViewModels;
    using AutoMapper;
    using System;
    using System.Collections.Generic;
    using System.Linq;

    using QuareTix.Simulation.MathHelpers;

    public class GeneratorService : ProductService, IDisposable
    {
        /// <summary>
        /// Converts a database generator instance to a generator domain instance.
        /// </summary>
        /// <param name="dbGenerator">A QuareTix.PV.Contracts.Model.Products_Generator instance.</param>
        /// <returns>Returns a QuareTix.PV.ViewModels.GeneratorDb2Calc instance.</returns>
        public GeneratorDb2Calc DbObjectToCalcObject(Products_Generator dbGenerator)

        {
            if (dbGenerator == null)
            {
                return null;
            }

            // Registers the AutoMapper mapping in the static configuration on every call, just
            // before it is used.
            Mapper.CreateMap<Products_Generator, GeneratorDb2Calc>();
            var generatorFieldInfoList = this.GetFieldInfoForType(typeof(Products_Generator));
            GeneratorDb2Calc generatorCalculation = Mapper.Map<Products_Generator, GeneratorDb2Calc>(dbGenerator);

            // Empties whatever the mapping put into Consumption, so the list holds only the sorted
            // rows added below.
            generatorCalculation.Consumption.Clear();

            // Company and Fuels must be loaded and non-null here, or these lines throw.
            generatorCalculation.Company = dbGenerator.Company.Name;
            generatorCalculation.FuelName = dbGenerator.Fuels.Name;
            generatorCalculation.FuelID = dbGenerator.Fuels.ID;

            // Sorting by Proz puts the points in ascending load order; Proz and FuelAmount must
            // have values, because .Value throws on null.
            foreach (GeneratorFuelConsumptions generatorFuelConsumption in dbGenerator.GeneratorFuelConsumptions.OrderBy(a => a.Proz))
            {
                generatorCalculation.Consumption.Add(new TupelViewModel<double, double> { Value1 = generatorFuelConsumption.Proz.Value, Value2 = generatorFuelConsumption.FuelAmount.Value });
            }

            // if no underload consumption is set, set one
            if (generatorCalculation.Consumption.Count == 4)
            {
                generatorCalculation.Consumption.Insert(0, new TupelViewModel<double, double> { Value1 = 0, Value2 = 0 });
            }

            // Pairs each field name of Products_Generator with its unit, so the calculation side
            // can look up units by name.
            foreach (var generatorFieldInfo in generatorFieldInfoList)
            {
                generatorCalculation.Units.Add(
                    new TupelViewModel<string, string>
                        {
                            Value1 = generatorFieldInfo.FieldName,
                            Value2 = generatorFieldInfo.FieldUnit
                        });
            }

            return generatorCalculation;
        }

        public IEnumerable<GeneratorDb2Calc> GetAllGeneratorsForCalculation()
        {
            return this.GetGeneratorsForCalculation(null);
        }

        public DBBasicDataViewModel GetDBBasicDataViewModel(Guid id)
        {
            // A product loaded from the project file takes precedence over the database when its
            // ID matches the requested one.
            Products_Generator dBGenerator = this.ProductFromProjectFile as Products_Generator;

            // The database is queried when no generator came from the project file or its ID
            // differs from the one requested.
            if (dBGenerator == null || !dBGenerator.ID.Equals(id))
            {
                GeneratorRepository generatorRepository = new GeneratorRepository(this.Context);

                GeneratorSpecification spec = new GeneratorSpecification { ProductID = id };

                // First throws when no generator matches the ID.
                dBGenerator = generatorRepository.GetBySpec(spec).First();
            }

            return base.GetDBBasicDataViewModel(dBGenerator);
        }

        public Products_Generator GetGenerator(Guid id)
        {
            GeneratorRepository generatorRepository = new GeneratorRepository(this.Context);
            
            return generatorRepository.GetAll<Products_Generator>().Where(p => p.ID == id).First();
        }

        public GeneratorDb2Calc GetGeneratorForCalculation(Guid id)
        {
            List<Guid> idList = new List<Guid>() { id };

            // FirstOrDefault gives null when no generator has this ID.
            return this.GetGeneratorsForCalculation(idList).FirstOrDefault();
        }

        public DBGeneratorViewModel GetGeneratorViewModel(Guid id)
        {
            // Unlike GetDBBasicDataViewModel, a project-file generator with a different ID makes
            // this method return null instead of loading from the database.
            Products_Generator generator = this.ProductFromProjectFile as Products_Generator;

            if (generator == null)
            {
                GeneratorRepository generatorRepository = new GeneratorRepository(this.Context);
                GeneratorSpecification spec = new GeneratorSpecification { ProductID = id };

                // First throws when the database has no generator with this ID.
                generator = generatorRepository.GetBySpec(spec).First();
            }
            else
            {
                if (!generator.ID.Equals(id))
                {
                    return null;
                }
            }

            Mapper.CreateMap<Products_Generator, DBGeneratorViewModel>();
            var generatorViewModel = Mapper.Map<Products_Generator, DBGeneratorViewModel>(generator);

            generatorViewModel.NumericEditViewModels = new Dictionary<string, NumericEditViewModel>();

            var generatorFieldInfoList = this.GetFieldInfoForType(typeof(Products_Generator));
            foreach (var generatorFieldInfo in generatorFieldInfoList)
            {
                var editViewModel = new NumericEditViewModel
                    {
                        FieldDescriptionWithUnit = generatorFieldInfo.FieldDescriptionWithUnit,
                        FieldFactor = generatorFieldInfo.FieldFaktor,
                        FieldName = generatorFieldInfo.FieldName,
                        FieldMask = generatorFieldInfo.FieldMask,
                        Max = generatorFieldInfo.FieldMax.ToFloat(),
                        Min = generatorFieldInfo.FieldMin.ToFloat(),
                        FieldType = generatorFieldInfo.FieldType
                    };

                // Keys by FieldName, so two field infos with the same name make Add throw.
                generatorViewModel.NumericEditViewModels.Add(editViewModel.FieldName, editViewModel);
            }

            // Fill AvailableFuels list.
            GenericRepository<Fuels> fuelsRepository = new GenericRepository<Fuels>(this.Context);
            FuelNames fuelNames = new FuelNames();
            foreach (Fuels fuel in fuelsRepository.GetAll().Where(a => a.ID.Equals(new Guid("E75DB48B-82EE-471D-B458-775728045B52"))).Select(a => a).OrderBy(b => b.Position))
            {
                string fuelName = fuel.Name;

                // fuelName is an out argument, so whatever TryGetValue assigns replaces the
                // database name before it is added.
                fuelNames.TryGetValue(fuel.ID, out fuelName);

                generatorViewModel.AvailableFuels.Add(fuel.ID, fuelName);
            }

            // Fill AvailablePhases with default data
            generatorViewModel.AvailablePhases.Add(1, Resources.UIStrings.ResourceManager.GetString("StringPhaseOne"));
            generatorViewModel.AvailablePhases.Add(2, Resources.UIStrings.ResourceManager.GetString("StringPhaseTwo"));
            generatorViewModel.AvailablePhases.Add(3, Resources.UIStrings.ResourceManager.GetString("StringPhaseThree"));

            // Preselects the fuel the generator currently uses.
            generatorViewModel.SelectedFuelID = generator.Fuels.ID;

            // Set read only property to use in UI and ViewModel.
            generatorViewModel.ReadOnly = !generator.IsUserDefined.Value;

            foreach (GeneratorFuelConsumptions generatorFuelConsumption in generator.GeneratorFuelConsumptions.Select(a => a).OrderBy(b => b.Proz))
            {
                generatorViewModel.GeneratorFuelConsumptionValues.Add(new TupelViewModel<double, double> { Value2 = generatorFuelConsumption.FuelAmount.Value, Value1 = generatorFuelConsumption.Proz.Value });
            }

            // if no underload consumption is set, set one
            if (generatorViewModel.GeneratorFuelConsumptionValues.Count == 4)
            {
                generatorViewModel.GeneratorFuelConsumptionValues.Insert(0, new TupelViewModel<double, double> { Value2 = 0, Value1 = 0 });
            }

            // Runs after the zero point is inserted, so the curve starts from it.
            this.SetGeneratorFuelConsumptionsSplineValues(generatorViewModel);

            return generatorViewModel;
        }

        /// <summary>
        /// Gets one or many generators specified in idList as list of domain generator objects.
        /// </summary>
        /// <param name="idList">A list of generator ids.</param>
        /// <returns>Returns a list of QuareTix.PV.ViewModels.GeneratorDb2Calc instances.</returns>
        public IEnumerable<GeneratorDb2Calc> GetGeneratorsForCalculation(List<Guid> idList)
        {
            var generatorRepository = new GeneratorRepository(this.Context);
            // A null idList selects every generator; otherwise only those whose ID is in the list.
            var generators = idList == null ? generatorRepository.GetAll<Products_Generator>() : generatorRepository.GetAll<Products_Generator>().Where(p => idList.Contains(p.ID));

            // As an iterator, nothing is queried until the caller enumerates the result, so
            // Context must still be usable at that time.
            foreach (var generator in generators)
            {
                yield return this.DbObjectToCalcObject(generator);
            }
        }

        public void SaveDBBasicDataViewModel(DBBasicDataViewModel dbBasicDataViewModel)
        {
            GeneratorRepository generatorRepository = new GeneratorRepository(this.Context);
            
            GeneratorSpecification spec = new GeneratorSpecification { ProductID = dbBasicDataViewModel.ID };

            Products_Generator dbGenerator = generatorRepository.GetBySpec(spec).First();

            // Copies the basic-data values onto the loaded entity through the base class.
            this.SetEntityValuesFromViewModel(dbGenerator, dbBasicDataViewModel);
        }

        public void SaveViewModel(DBGeneratorViewModel dbGeneratorViewModel)
        {
            GeneratorRepository generatorRepository = new GeneratorRepository(this.Context);

            GeneratorSpecification spec = new GeneratorSpecification { ProductID = dbGeneratorViewModel.ID };

            Products_Generator generator = generatorRepository.GetBySpec(spec).First();

            Mapper.CreateMap<DBGeneratorViewModel, Products_Generator>();
            // Maps onto the existing entity instance, not a new one, so the loaded generator
            // itself is updated.
            Mapper.Map<DBGeneratorViewModel, Products_Generator>(dbGeneratorViewModel, generator);

            // The fuel is replaced only when the selection changed; FirstOrDefault sets Fuels to
            // null when no fuel has the selected ID.
            if (!generator.Fuels.ID.Equals(dbGeneratorViewModel.SelectedFuelID))
            {
                GenericRepository<Fuels> fuelsRepository = new GenericRepository<Fuels>(this.Context);

                generator.Fuels = fuelsRepository.GetAll().FirstOrDefault(x => x.ID.Equals(dbGeneratorViewModel.SelectedFuelID));
            }

            GenericRepository<GeneratorFuelConsumptions> generatorFuelConsumptionRepository = new GenericRepository<GeneratorFuelConsumptions>(this.Context);

            // remove old fuel consumption values
            foreach (GeneratorFuelConsumptions generatorFuelConsumption in generator.GeneratorFuelConsumptions.ToArray())
            {
                generatorFuelConsumptionRepository.Remove(generatorFuelConsumption);
            }

            // Add new generator fuel consumption values
            foreach (var tupel in dbGeneratorViewModel.GeneratorFuelConsumptionValues)
            {
                // Each row of the edit list becomes a new consumption record with a fresh ID:
                // Value1 is the load percentage, Value2 the fuel amount.
                GeneratorFuelConsumptions generatorFuelConsumption = new GeneratorFuelConsumptions()
                    {
                        ID = Guid.NewGuid(),
                        Proz = tupel.Value1,
                        FuelAmount = tupel.Value2
                    };

                generator.GeneratorFuelConsumptions.Add(generatorFuelConsumption);
            }
        }

        public void SetGeneratorFuelConsumptionsSplineValues(DBGeneratorViewModel dbGeneratorViewModel)
        {
            // Value2 holds the fuel amounts (y values) and Value1 the load percentages (x values)
            // of the same points, in list order.
            var productionList = dbGeneratorViewModel.GeneratorFuelConsumptionValues.Select(fa => fa.Value2).ToList();

            var loadList = dbGeneratorViewModel.GeneratorFuelConsumptionValues.Select(fa => fa.Value1).ToList();

            dbGeneratorViewModel.GeneratorFuelConsumptionsSpline.Clear();

            // An empty point list is replaced by a single (0, 0) point, so the spline always gets
            // input.
            if (loadList.Count == 0 || productionList.Count == 0)
            {
                loadList.Add(0);
                productionList.Add(0);
            }

            var spline = new Spline(loadList.ToArray(), productionList.ToArray());

            const int Steps = 100;
            // Samples integer loads 0 to 99, which gives 100 points; load 100 itself is not
            // sampled. For example, x = 50 stores the interpolated fuel amount at 50 % load.
            for (int x = 0; x < Steps; x++)
            {
                dbGeneratorViewModel.GeneratorFuelConsumptionsSpline.Add(
                    new TupelViewModel<double, double> { Value1 = x, Value2 = spline.GetY(x) });
            }
        }

        public Dictionary<string, string> ValidateGeneratorViewModel(DBGeneratorViewModel dbGeneratorViewModel)
        {
            Dictionary<string, string> result = new Dictionary<string, string>();
            GeneratorVerification generatorVerification = new GeneratorVerification(null);

            // CeckProduct adds its findings to result, which is returned as is; an empty
            // dictionary means nothing was reported.
            generatorVerification.CeckProduct(result);

            return result;
        }

        public void Dispose()
        {
        }
    }
}
