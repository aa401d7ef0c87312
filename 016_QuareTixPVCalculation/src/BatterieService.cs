/*
 * Turns battery product records into calculation objects, editable view models and XML, and writes
 * edited view models back to the entities. Entities are loaded through BatterieRepository on the
 * inherited Context, or taken from ProductFromProjectFile when that holds a battery with the
 * requested ID. DbObjectToCalcObject is the shared conversion step for the calculation paths.
 * GetBatterieViewModel scales stored values into display units and builds a capacity table keyed
 * by CapacityTimeDict labels. SaveViewModel divides those values back and rebuilds the capacity
 * points. A single BatterieTranslation instance supplies the localized lookup names and the
 * mapping from labels to current values.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using QuareTix.Simulation;
using System.Diagnostics;
using System.Collections;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using System.Data.Objects.DataClasses;
using QuareTix.PV.ViewModels;
using QuareTix.PV.DB;
using QuareTix.Simulation.MathHelpers;
using AutoMapper;
using QuareTix.Common;
using System.Data.Objects;
using System.Xml.Linq;

namespace QuareTix.PV.Calculation
{
	/// <summary>
	/// Relies on Context, GetFieldInfoForType, ProductFromProjectFile, GetDBBasicDataViewModel and
	/// SetEntityValuesFromViewModel, which are not declared in this class and so come from
	/// ProductService.
	/// </summary>
	public class BatterieService : ProductService
    {
        /// <summary>
        /// Reused for every lookup, so localized names and CapacityTimeDict values come from one
        /// instance for the whole service lifetime.
        /// </summary>
        private BatterieTranslation _batterieTranslation;

        public BatterieService()
        {
            _batterieTranslation = new BatterieTranslation();
        }

	    /// <summary>
	    /// Returns null for a null entity. Otherwise AutoMapper copies the scalar properties, and
	    /// the navigation properties add company, grid, construction and type data. Each
	    /// translation dictionary indexer throws KeyNotFoundException when an ID has no localized
	    /// entry.
	    /// </summary>
	    public BatterieDb2Calc DbObjectToCalcObject(Products_PVBattery dbBattery)
	    {
			if(dbBattery == null)
				return null;

		    List<ProductFieldInfo> fieldInfos = GetFieldInfoForType(
				typeof(Products_PVBattery));

            // The map is registered again on every conversion, right before it is used.
            Mapper.CreateMap<Products_PVBattery, BatterieDb2Calc>();
            BatterieDb2Calc ret = Mapper.Map<Products_PVBattery, BatterieDb2Calc>(dbBattery);
		    ret.CompanyName = dbBattery.Company.Name;
			ret.GridId = dbBattery.BatteryFenceConstructions.ID;
			ret.ConstructionId = dbBattery.BatteryConstructions.ID;
			ret.Anwendung = _batterieTranslation.GetLocalizedAvailableApplications()[dbBattery.BatteryApplications.ID];
			ret.Gitterbauart = _batterieTranslation.GetLocalizedFenceConstructions()[dbBattery.BatteryFenceConstructions.ID];
			ret.BatteryTypeId = dbBattery.BatteryTypes.ID;
			ret.Batterietyp = _batterieTranslation.GetLocalizedAvailableTypes()[dbBattery.BatteryTypes.ID];
			ret.Construction = _batterieTranslation.GetLocalizedAvailableAvailableConstructions()[dbBattery.BatteryConstructions.ID];

			// Clearing first ensures the curve only holds points from this record.
			ret.CapacityCurrentCurve1.Clear();
			EntityCollection<BatterieCapacityCurrentPoints> curvePoints = dbBattery.BatterieCapacityCurrentPoints;
			// Points are sorted by ascending current, so the curve's x values run upward.
			foreach(BatterieCapacityCurrentPoints point in
				curvePoints.OrderBy(a => a.Current))
			{
				// Points with a current of 500 or more are skipped; for example, currents 10, 100
				// and 500 keep only 10 and 100.
				if(point.Current >= 500 && point.Current != null)
					continue;

				ret.CapacityCurrentCurve1.Add(new TupelViewModel<double, double>()
				{
					Value1 = point.Current.Value,
					Value2 = point.Capacity.Value
				});	
			}

			// Adds one name/unit pair for each field description of Products_PVBattery, in the
			// order GetFieldInfoForType returns them.
			foreach(ProductFieldInfo fieldInfo in fieldInfos)
				ret.Units.Add(new TupelViewModel<string, string>()
				{
					Value1 = fieldInfo.FieldName,
					Value2 = fieldInfo.FieldUnit
				});

			return ret;
	    }

	    public IEnumerable<BatterieDb2Calc> GetAllBatterieForCalculation()
		{
			// A null list means no filter to GetDBObjectListByProductIds, so every battery is
			// returned.
			return GetBatteriesForCalculation(null);
		}

		/// <summary>
		/// Wraps the ID in a one-element list. FirstOrDefault yields null when no battery has that
		/// ID.
		/// </summary>
		public BatterieDb2Calc GetBatterieForCalculation(Guid id)
		{
			List<Guid> idList = new List<Guid>
				    {
				        id
				    };
			return GetBatteriesForCalculation(idList).FirstOrDefault();
		}

		/// <summary>
		/// Builds a blank calculation object whose only content is the unit list, filled the same
		/// way DbObjectToCalcObject fills it.
		/// </summary>
		public BatterieDb2Calc NewBatterieDb2Calc()
		{
			BatterieDb2Calc ret = new BatterieDb2Calc();
			List<ProductFieldInfo> fieldInfos = GetFieldInfoForType(
				typeof(Products_PVBattery));

			foreach (ProductFieldInfo fieldInfo in fieldInfos)
				ret.Units.Add(new TupelViewModel<string, string>()
				{
					Value1 = fieldInfo.FieldName,
					Value2 = fieldInfo.FieldUnit
				}); 

			return ret;
		}

		/// <summary>
		/// A battery from the project file is used only if its ID equals id, otherwise null is
		/// returned. Without a project battery, the database is queried, and First throws when
		/// nothing matches.
		/// </summary>
		public DBBatterieViewModel GetBatterieViewModel(Guid id)
		{
			var batterie = ProductFromProjectFile as Products_PVBattery;
			if(batterie == null)
			{
				BatterieRepository batterieRepository =
					new BatterieRepository(Context);
				BatterieSpecification batterieSpecification = new BatterieSpecification
				{
					ProductID = id
				};
			
				batterie = batterieRepository.GetBySpec(batterieSpecification).First();
			}
			else
			{
				if (!batterie.ID.Equals(id))
					return null;
			}
			Mapper.CreateMap<Products_PVBattery, DBBatterieViewModel>();
			DBBatterieViewModel dto = Mapper.Map<Products_PVBattery, DBBatterieViewModel>(batterie);
			// Adds one numeric editor per field, keyed by field name. Dictionary.Add throws if two
			// fields share a name.
			dto.NumericEditViewModels = new Dictionary<string, NumericEditViewModel>();
			List<ProductFieldInfo> fieldInfos = GetFieldInfoForType(typeof(Products_PVBattery));
			foreach (var fieldInfo in fieldInfos)
			{
				NumericEditViewModel numericEditViewModel = new NumericEditViewModel
				                                 	{
				                                 		FieldDescriptionWithUnit = fieldInfo.FieldDescriptionWithUnit,
				                                 		FieldFactor = fieldInfo.FieldFaktor,
				                                 		FieldName = fieldInfo.FieldName,
				                                 		FieldMask = fieldInfo.FieldMask,
				                                 		Max = fieldInfo.FieldMax.ToFloat(),
				                                 		Min = fieldInfo.FieldMin.ToFloat(),
				                                 		FieldType = fieldInfo.FieldType
				                                 	};
				dto.NumericEditViewModels.Add(numericEditViewModel.FieldName, numericEditViewModel);
			}
			
			dto.SelApplicationID = batterie.BatteryApplications.ID;
			dto.SelBatterieTypeID = batterie.BatteryTypes.ID;
			dto.SelConstructionID = batterie.BatteryConstructions.ID;
			dto.SelNormID = batterie.BatteryNorms.ID;
			dto.SelFenceConstructionID = batterie.BatteryFenceConstructions.ID;

			dto.AvailableConstructions = new Dictionary<Guid,string>();
			dto.AvailableNorms = new Dictionary<Guid, string>();
			dto.AvailableApplications = new Dictionary<Guid, string>();
			dto.AvailableTypes = new Dictionary<Guid, string>();
			dto.AvailableFenceConstruction = new Dictionary<Guid, string>();

			dto.CapactiyCurrent = new ObservableCollection<TupelViewModel<string, double>>();
			dto.CapactiyCurrentSpline = new ObservableCollection<TupelViewModel<double, double>>();

			// Converts stored values to display units, for example width 0.2 becomes 200 and
			// efficiency 0.95 becomes 95. Length is multiplied only when it is below 1, so 0.25
			// becomes 250 while a stored 250 stays 250.
			dto.Width *= 1000;
			dto.Height *= 1000;
			if (dto.Length < 1)
			{
				dto.Length *= 1000;
			}
			dto.Selfdischarge *= 100;
			dto.ChargeEfficiency *= 100;
			dto.DischargeEfficiency *= 100;

			// IsUserDefined.Value throws when the column is null. Batteries that are not
			// user-defined become read-only.
			dto.ReadOnly = !batterie.IsUserDefined.Value;

			// For example, 0.004 becomes 4.
			dto.InternalResistance = batterie.InternalResistance.Value*1000;

			GenericRepository<BatteryConstructions> constructionsRepository =
				new GenericRepository<BatteryConstructions>(Context);
			// Only constructions are sorted by name; the other lookup lists keep repository order.
			constructionsRepository.GetAll().OrderBy(a => a.Name).
					ToList().ForEach(bc => dto.AvailableConstructions.Add(bc.ID, _batterieTranslation.GetLocalizedAvailableAvailableConstructions()[bc.ID]));

			GenericRepository<BatteryNorms> normRepository =
				new GenericRepository<BatteryNorms>(Context);
			normRepository.GetAll().
				ToList().ForEach(bc => dto.AvailableNorms.Add(bc.ID, bc.Name));

			GenericRepository<BatteryApplications> applicationRepository =
				new GenericRepository<BatteryApplications>(Context);
			applicationRepository.GetAll().
				ToList().ForEach(bc => dto.AvailableApplications.Add(bc.ID, _batterieTranslation.GetLocalizedAvailableApplications()[bc.ID]));
			
			GenericRepository<BatteryTypes> batterieTypesRepository =
				new GenericRepository<BatteryTypes>(Context);
			// Only the type with this fixed ID is offered. If it is absent, type is null and the
			// next line throws.
			var type =
				batterieTypesRepository.GetAll().Where(a => a.ID.Equals(new Guid("32bbbdef-65db-447a-a73e-9487ebe6a3d7"))).FirstOrDefault();
			dto.AvailableTypes.Add(type.ID, _batterieTranslation.GetLocalizedAvailableTypes()[type.ID]);

			GenericRepository<BatteryFenceConstructions> fenceConstructionRepository =
				new GenericRepository<BatteryFenceConstructions>(Context);
			fenceConstructionRepository.GetAll().
				ToList().ForEach(bc => dto.AvailableFenceConstruction.Add(bc.ID, _batterieTranslation.GetLocalizedFenceConstructions()[bc.ID]));

			// Each point is labeled with the first CapacityTimeDict key whose value, rounded to
			// one decimal with midpoints away from zero, equals the point's rounded current; for
			// example, 2.34 and 2.3 both round to 2.3 and match. With no match the key is null,
			// and that point is left out along with the two excluded labels.
			foreach (BatterieCapacityCurrentPoints cpp in
				batterie.BatterieCapacityCurrentPoints.Select(a => a).
				OrderBy(a => a.Current))
			{
				TupelViewModel<string, double> tupel = new TupelViewModel<string, double>();
				// Capacity is shown rounded to two decimals.
				tupel.Value2 = Math.Round(cpp.Capacity.Value,2);
				tupel.Value1 = _batterieTranslation.CapacityTimeDict().FirstOrDefault(kvp =>
				                                                                      {
				                                                                      	double tmp =
				                                                                      		Math.Round(kvp.Value, 1,
				                                                                      		           MidpointRounding.AwayFromZero);
				                                                                      	return tmp.Equals(
				                                                                      		Math.Round(
				                                                                      			cpp.Current.Value, 1,
				                                                                      			MidpointRounding.
				                                                                      				AwayFromZero));
				                                                                      }).Key;

				if (tupel.Value1 != null && !tupel.Value1.Equals("48h@350A") && !tupel.Value1.Equals("1h@350A"))
				{
					dto.CapactiyCurrent.Add(tupel);
				}
			}

			// The spline is computed from the table just built, so it has to follow the loop.
			SetCapactiyCurrentSplineValues(dto);
			return dto;
		}

		/// <summary>
		/// A lazy iterator, so the query runs only when the result is enumerated. An empty ID list
		/// yields nothing, because GetDBObjectListByProductIds returns null for it.
		/// </summary>
		public IEnumerable<BatterieDb2Calc> GetBatteriesForCalculation(List<Guid> idList)
		{
			IEnumerable<Products_PVBattery> batList = GetDBObjectListByProductIds(idList);
			if (batList == null)
				yield break;

			foreach (Products_PVBattery dbBattery in batList)
			{
				yield return DbObjectToCalcObject(dbBattery);
			}
		}

		/// <summary>
		/// Returns one XML element per battery, keyed by ID, or an empty dictionary for an empty
		/// list. Context is cast with "as", so a context of any other type passes null to the
		/// serializer. The serializer is disposed once the loop ends.
		/// </summary>
		public Dictionary<Guid, XElement> GetBatteriesForSaving(List<Guid> idList)
		{
			IEnumerable<Products_PVBattery> batList = GetDBObjectListByProductIds(idList);

			Dictionary<Guid, XElement> ret = new Dictionary<Guid, XElement>();
			if (batList == null)
				return ret;
			using(DBEntitySerializer serializer = new DBEntitySerializer())
			{
				serializer.context = Context as PvDbContext;
				foreach(Products_PVBattery bat in batList)
				{
					ret.Add(bat.ID, serializer.Products_PVBatteryToXML(bat));
				}
			}
			return ret;
		}

		/// <summary>
		/// Picks the battery source by the same rule as GetBatterieViewModel, then delegates to the
		/// overload that takes the entity.
		/// </summary>
		public DBBasicDataViewModel GetDBBasicDataViewModel(Guid id)
		{
			Products_PVBattery bat = ProductFromProjectFile as Products_PVBattery;
			if(bat == null)
			{
				BatterieRepository repo = new BatterieRepository(Context);
				BatterieSpecification spec = new BatterieSpecification();
				spec.ProductID = id;
				bat = repo.GetBySpec(spec).First();
			}
			else
			{
				if (!bat.ID.Equals(id))
					return null;
			}
			return GetDBBasicDataViewModel(bat);
		}

		/// <summary>
		/// Always reads from the database, ignoring ProductFromProjectFile. First throws if the ID
		/// is absent.
		/// </summary>
		public Products_PVBattery GetPVBatterie(Guid id)
		{
			BatterieRepository repo = new BatterieRepository(Context);
			return repo.GetAll<Products_PVBattery>().Where(p => p.ID == id).Select(a => a).First();
		}

		/// <summary>
		/// For example, 2.0 V per cell with 6 cells in series gives 12.0.
		/// </summary>
		public void RecalculateRatedVoltage(DBBatterieViewModel dbBatterieViewModel)
		{
			dbBatterieViewModel.RatedVoltageCalculated = dbBatterieViewModel.RatedVoltage *
			                                             dbBatterieViewModel.NumberOfCellsSerie;
		}

		/// <summary>
		/// Loads the entity by ID and copies the values onto it. The context is not saved here.
		/// First throws for an unknown ID.
		/// </summary>
		public void SaveDBBasicDataViewModel(DBBasicDataViewModel dbBasicDataViewModel)
		{
			BatterieRepository batterieRepository = new BatterieRepository(Context);
			BatterieSpecification batterieSpecification = new BatterieSpecification();
			batterieSpecification.ProductID = dbBasicDataViewModel.ID;

			Products_PVBattery batterie = batterieRepository.GetBySpec(batterieSpecification).First();
			SetEntityValuesFromViewModel(batterie, dbBasicDataViewModel);
		}

		/// <summary>
		/// Writes the view model onto the tracked entity: scalar mapping first, then the lookup
		/// references, then unit conversion, then the capacity points.
		/// </summary>
		public void SaveViewModel(DBBatterieViewModel dbBatterieViewModel)
		{
			BatterieRepository batterieRepository = new BatterieRepository(Context);
			BatterieSpecification batterieSpecification = new BatterieSpecification();
			batterieSpecification.ProductID = dbBatterieViewModel.ID;

			Products_PVBattery batterie = batterieRepository.GetBySpec(batterieSpecification).First();
			// The mapping copies display-unit values such as Width. The divisions further down
			// overwrite them, so they must run after this call.
			Mapper.CreateMap<DBBatterieViewModel, Products_PVBattery>();
			Mapper.Map<DBBatterieViewModel, Products_PVBattery>(dbBatterieViewModel, batterie);

			// A lookup is replaced only when the selected ID differs. FirstOrDefault sets it to
			// null if the selected ID is not in the repository.
			if (!batterie.BatteryApplications.ID.Equals(dbBatterieViewModel.SelApplicationID))
			{
				GenericRepository<BatteryApplications> applicationRepository =
					new GenericRepository<BatteryApplications>(Context);
				batterie.BatteryApplications =
					applicationRepository.GetAll().FirstOrDefault(x => x.ID.Equals(dbBatterieViewModel.SelApplicationID));
			}
			if (!batterie.BatteryTypes.ID.Equals(dbBatterieViewModel.SelBatterieTypeID))
			{
				GenericRepository<BatteryTypes> batterieTypesRepository =
					new GenericRepository<BatteryTypes>(Context);
				batterie.BatteryTypes =
					batterieTypesRepository.GetAll().FirstOrDefault(x => x.ID.Equals(dbBatterieViewModel.SelBatterieTypeID));
			}
			if (!batterie.BatteryConstructions.ID.Equals(dbBatterieViewModel.SelConstructionID))
			{
				GenericRepository<BatteryConstructions> constructionsRepository =
					new GenericRepository<BatteryConstructions>(Context);
				batterie.BatteryConstructions =
					constructionsRepository.GetAll().FirstOrDefault(x => x.ID.Equals(dbBatterieViewModel.SelConstructionID));
			}
			if (!batterie.BatteryNorms.ID.Equals(dbBatterieViewModel.SelNormID))
			{
				GenericRepository<BatteryNorms> normRepository =
					new GenericRepository<BatteryNorms>(Context);
				batterie.BatteryNorms =
					normRepository.GetAll().FirstOrDefault(x => x.ID.Equals(dbBatterieViewModel.SelNormID));
			}
			if (!batterie.BatteryFenceConstructions.ID.Equals(dbBatterieViewModel.SelFenceConstructionID))
			{
				GenericRepository<BatteryFenceConstructions> fenceConstructionRepository =
					new GenericRepository<BatteryFenceConstructions>(Context);
				batterie.BatteryFenceConstructions =
					fenceConstructionRepository.GetAll().FirstOrDefault(x => x.ID.Equals(dbBatterieViewModel.SelFenceConstructionID));
			}

			// Reverses the display scaling: 200 becomes 0.2, 95 becomes 0.95, and (below) a
			// resistance of 4 becomes 0.004. Length is always divided here.
			batterie.Width = dbBatterieViewModel.Width/1000;
			batterie.Height = dbBatterieViewModel.Height/1000;
			batterie.Length = dbBatterieViewModel.Length/1000;
			batterie.Selfdischarge = dbBatterieViewModel.Selfdischarge/100;
			batterie.Selfdischarge = dbBatterieViewModel.Selfdischarge/100;
			batterie.ChargeEfficiency = dbBatterieViewModel.ChargeEfficiency/100;
			batterie.DischargeEfficiency = dbBatterieViewModel.DischargeEfficiency/100;

			batterie.InternalResistance = dbBatterieViewModel.InternalResistance/1000;

			GenericRepository<BatterieCapacityCurrentPoints> cCPointsRepository =
				new GenericRepository<BatterieCapacityCurrentPoints>(Context);
			// ToArray takes a snapshot so that removing points does not change the collection
			// being enumerated.
			foreach (BatterieCapacityCurrentPoints cpp in batterie.BatterieCapacityCurrentPoints.ToArray())
			{
				cCPointsRepository.Remove(cpp);
			}
			int count = 0;
			foreach (TupelViewModel<string, double> tupel in dbBatterieViewModel.CapactiyCurrent)
			{
				// Each label is turned back into a current through CapacityTimeDict. An unknown
				// label throws KeyNotFoundException.
				BatterieCapacityCurrentPoints cpp = new BatterieCapacityCurrentPoints
				                                    	{
				                                    		ID = Guid.NewGuid(),
				                                    		Capacity =  tupel.Value2,
				                                    		Current = _batterieTranslation.CapacityTimeDict()[tupel.Value1]
				                                    	};
				batterie.BatterieCapacityCurrentPoints.Add(cpp);
				count++;
			}
			Debug.WriteLine(count + " Capacity/Current Points saved");
		}

		/// <summary>
		/// The x values are the currents for each table label and the y values are capacities, with
		/// a (0, 0) origin added first. The spline is sampled at the integers 0 to 99, and the
		/// samples are stored in reverse order, from 99 down to 0.
		/// </summary>
		public void SetCapactiyCurrentSplineValues(DBBatterieViewModel dbBatterieViewModel)
		{
			
			
			List<double> chargeList = new List<double>();
			List<double> timeSplineList = new List<double>();
			timeSplineList.Add(0);
			chargeList.Add(0);
			foreach (TupelViewModel<string, double> tupel in dbBatterieViewModel.CapactiyCurrent)
			{
				chargeList.Add(tupel.Value2);
				timeSplineList.Add(_batterieTranslation.CapacityTimeDict()[tupel.Value1]);
			}
			// Clearing the collection lets repeated calls replace the curve rather than append to
			// it.
			dbBatterieViewModel.CapactiyCurrentSpline.Clear();
			List<TupelViewModel<double, double>> curent_charge_splineVals = new List<TupelViewModel<double, double>>();
			var spline = new Spline(timeSplineList.ToArray(), chargeList.ToArray());
			for (int i = 0; i < 100; i++)
			{
				curent_charge_splineVals.Add(new TupelViewModel<double, double>()
				{
					Value1 = i,
					Value2 = spline.GetY(i)
				});
			}
				
			curent_charge_splineVals.Reverse();
			curent_charge_splineVals.ForEach(t => dbBatterieViewModel.CapactiyCurrentSpline.Add(t));
		}

	    /// <summary>
	    /// Converts entities the caller has already loaded, lazily. A null batList throws once
	    /// enumeration starts.
	    /// </summary>
	    public IEnumerable<BatterieDb2Calc> TransferBatteriesForCalculation(IEnumerable<Products_PVBattery> batList)
        {
            foreach (Products_PVBattery dbBattery in batList)
            {
                yield return DbObjectToCalcObject(dbBattery);
            }
        }

		/// <summary>
		/// Uses the view model values as entered, in display units, and pairs each label's current
		/// with its capacity. The result contains whatever CheckProduct adds to retVal. A local
		/// BatterieTranslation is used here instead of the field.
		/// </summary>
		public Dictionary<string, string> ValidateBatterieViewModel(DBBatterieViewModel dbBatterieViewModel)
		{
			Dictionary<string, string> retVal = new Dictionary<string, string>();
			BatterieTranslation bat = new BatterieTranslation();

			var model = new PVBatterieCalculationModel()
			            	{
			            		InternalResistance = dbBatterieViewModel.InternalResistance,
			            		RatedVoltage = dbBatterieViewModel.RatedVoltage,
			            		SelfDischarge = dbBatterieViewModel.Selfdischarge
			            	};

			foreach(var curr in dbBatterieViewModel.CapactiyCurrent)
			{
				model.DurationCapacities.Add(new Tuple<double,double>(bat.CapacityTimeDict()[curr.Value1], curr.Value2));
			}

			var verification = new PVBatterieVerification(model);
			verification.CheckProduct(retVal);

			return retVal;
		}

		/// <summary>
		/// A null list returns every battery. A non-empty list filters by ID. An empty list leaves
		/// the result null, so callers must check for null.
		/// </summary>
		private IEnumerable<Products_PVBattery> GetDBObjectListByProductIds(List<Guid> idList)
		{
			BatterieRepository batterieRepository = new BatterieRepository(Context);

			IEnumerable<Products_PVBattery> batterieList = null;
			// A null list returns all batteries; an empty ID list leaves the result null. Callers
			// must handle null.
			if(idList == null)
				batterieList = batterieRepository.GetAll<Products_PVBattery>();
			else if(idList.Count != 0)
				batterieList =
					batterieRepository.GetAll<Products_PVBattery>().Where(p => idList.Contains(p.ID)).
						Select(a => a);

			return batterieList;
		}

		/// <summary>
		/// Unlike GetBatterieForCalculation, this throws when the ID is unknown, because First gets
		/// an empty sequence. It ignores the project file.
		/// </summary>
		public BatterieDb2Calc GetCalcObjectForDbId(Guid id)
		{
			List<Guid> idList = new List<Guid>(new Guid[] { id });
			Products_PVBattery bat = GetDBObjectListByProductIds(idList).First();
			return DbObjectToCalcObject(bat);
		}
	}
}
