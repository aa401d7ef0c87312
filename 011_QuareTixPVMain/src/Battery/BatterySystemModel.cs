/*
 * Holds the editable settings of one battery system as ValueForGui fields, together with a
 * BatteryModel for the chosen battery type, and derives sizing figures from both. SetValueFromDb
 * fills the fields from a Products_PVBatterieSystem record and rebuilds the battery model through
 * BatterieService. SaveToDb(batSys, context) copies the fields back onto a record, while the
 * parameterless save methods open their own PvDbContext, pick the target record and call
 * SaveChanges. The constructor and SetValueFromDb key the efficiency table at 0 to 1.25 in steps
 * of 0.25, and saving reads exactly those keys. Each database call resolves a fresh context and
 * disposes it before returning.
 */
using System;
using System.Collections.Generic;
using System.Data.Objects;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.Units;
using QuareTix.PV.Serialization;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.Battery
{
    /// <summary>
    /// Derived properties read Battery and the ValueForGui fields live on each access, so their
    /// results follow any edit without a refresh step.
    /// </summary>
    public class BatterySystemModel
    {
        public ValueForGui<string> CompanyName;
        public Guid CompanyId { get; set; }

        public Guid SystemId { get; set; }
        public ValueForGui<string> SystemName;

        public ValueForGui<int> NumberOfBatteriesParallel;
        public ValueForGui<double> BatteryVoltage;
        public ValueForGui<double> NominalPower;

        public ValueForGui<double> MaxCharge;
        public ValueForGui<double> MaxDischarge;
        public ValueForGui<double> MaxSoc;
        public ValueForGui<double> MinSoc;
        public ValueForGui<double> SocMin;
        public ValueForGui<double> SocBoostStart;
        public ValueForGui<double> SocBoostEnd;
        public ValueForGui<double> SocFloatStart;
        public ValueForGui<double> SocFullEnd;
        public ValueForGui<double> SocEqualEnd;
        public ValueForGui<double> BoostDuration;
        public ValueForGui<double> DurationFull;
        public ValueForGui<double> DurationEqualisation;
        public ValueForGui<double> CycleFull;
        public ValueForGui<double> CycleEqualisation;

        /// <summary>
        /// Keys 0.0, 0.25, 0.5, 0.75, 1.0 and 1.25 map one-to-one to the record columns E0, E25,
        /// E50, E75, E100 and E125.
        /// </summary>
        public SortedDictionary<double, double> EfficiencyPoints; 

        public bool IsUserDefined { get; set; }

        /// <summary>
        /// Battery is never changed in place: the BatteryType setter, the constructor and
        /// SetValueFromDb each replace it with a new BatteryModel.
        /// </summary>
        public BatteryModel Battery { get; private set; }

        /// <summary>
        /// Setting a type wraps it in a new BatteryModel, and the getter reads it back from that
        /// model.
        /// </summary>
        public BatterieDb2Calc BatteryType
        {
            get { return Battery.BatteryType; }
            set { Battery = new BatteryModel(value); }
        }

        public double DeltaMinSoc
        {
            get
            {
                return 0.05;
            }
        }

        /// <summary>
        /// A quarter of the nominal power, rounded to a whole number: 1500 gives 375, and 1000
        /// gives 250.
        /// </summary>
        public double DeltaMaxPower
        {
            get
            {
                return (NominalPower.Value*0.25).Round(0);
            }
        }

        /// <summary>
        /// Parallel strings times batteries per string: 3 in parallel at 48 V built from 12 V
        /// batteries gives 3 × 4 = 12.
        /// </summary>
        public int NumberOfBatteries
        {
            get
            {
                return NumberOfBatteriesParallel.Value * NumberOfBatteriesInSeries;
            }
        }

        /// <summary>
        /// Returns 0 unless the system voltage is an exact multiple of one battery's voltage: 48 /
        /// 12 gives 4, but 50 / 12 gives 0. A zero battery voltage makes the double remainder NaN,
        /// which also yields 0. A result of 0 makes NumberOfBatteries and the cell count 0 as well.
        /// </summary>
        public int NumberOfBatteriesInSeries
        {
            get
            {
                if (BatteryVoltage.Value%Battery.BatteryVoltage != 0)
                    return 0;
                return (int) Math.Floor(BatteryVoltage.Value/Battery.BatteryVoltage);
            }
        }

        /// <summary>
        /// The battery's NumberOfCellsSerie is truncated to int before multiplying, so 4 batteries
        /// with 6 cells each give 24.
        /// </summary>
        public int NumberOfBatteryCellsInSeries
        {
            get
            {
                return NumberOfBatteriesInSeries*(int) BatteryType.NumberOfCellsSerie;
            }
        }

        /// <summary>
        /// Battery C10 times the parallel count, divided by 3600, formatted with one decimal place
        /// in the battery capacity unit.
        /// </summary>
        public string C10
        {
            get
            {
                return (Battery.C10*NumberOfBatteriesParallel.Value/3600).ToUserValueAndUnitWithDecimalPlaces(1, Quantity.Batteriekapazitaet);
            }
        }

        /// <summary>
        /// C10 × parallel count × system voltage / 1000, scaled by the SOC window between SocMin
        /// and SocBoostEnd. For example, C10 100, 2 in parallel and 48 V give 9.6; with a window of
        /// 0.9 − 0.3 = 0.6 this becomes 5.76, which rounds to 5.8.
        /// </summary>
        public double BatteryEnergie
        {
            get
            {
                var ce = (Battery.C10 * NumberOfBatteriesParallel.Value * BatteryVoltage.Value / 1000);
                return (ce * (SocBoostEnd.Value - SocMin.Value)).Round(1);
            }
        }

        /// <summary>
        /// Every field is created through the factory with its GUI id, and the IDs start at the
        /// database defaults. Battery is set here, so BatteryType and the derived properties can be
        /// read right after construction.
        /// </summary>
        public BatterySystemModel()
        {
            CompanyName = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.BatteryCompany);
            CompanyId = DBQuareTixDefaults.Company;
            SystemId = DBQuareTixDefaults.BatSystem;
            SystemName = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.BatterySystemName);
            NumberOfBatteriesParallel = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.NumberOfBatteriesParrallel);
            BatteryVoltage = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.BatteryVoltage);
            NominalPower = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.NominalPower);
            MaxCharge = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.MaxCharge);
            MaxDischarge = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.MaxDischarge);
            MaxSoc = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.MaxSoc);
            MinSoc = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.MinSoc);
            SocMin = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocMin);
            SocBoostStart = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocBoostStart);
            SocBoostEnd = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocBoostEnd);
            SocFloatStart = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocFloatStart);
            SocFullEnd = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocFullEnd);
            SocEqualEnd = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocEqualEnd);
            BoostDuration = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.DauerBoost);
            DurationFull = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.DauerFull);
            DurationEqualisation = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.DauerEqualisation);
            CycleFull = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.ZyklusFull);
            CycleEqualisation = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.ZyklusEqualisation);
            // Default efficiencies, used until SetValueFromDb overwrites them.
            EfficiencyPoints = new SortedDictionary<double, double>
                {
                    {0.0, 0.8},
                    {0.25, 0.9},
                    {0.50, 0.95},
                    {0.75, 0.97},
                    {1.0, 0.98},
                    {1.25, 0.96}
                };

            // The context exists only while the new battery type is fetched; the resulting
            // BatteryModel outlives it.
            using (var db = IoCFactory.Resolve<PvDbContext>())
            {
                var batterieService = new BatterieService { Context = db };
                Battery = new BatteryModel(batterieService.NewBatterieDb2Calc());
            }
        }

        /// <summary>
        /// The charge to replace is the boost SOC span × C10 × parallel count. It is divided by (1
        /// − e^(−ln2·t)) and multiplied by ln2 and by the output voltage. With t = 1 the
        /// denominator is 0.5, so the factor is ln2 / 0.5 ≈ 1.386. Longer durations bring the
        /// factor down towards ln2. A BoostDuration of 0 makes the denominator 0 and the double
        /// result infinite or NaN.
        /// </summary>
        public double GetMinimumBoostLoadPower()
        {
            var ln2 = Math.Log(2);
            var t = BoostDuration.Value;
            const double f = 1;
            var charge = (SocBoostEnd.Value - SocBoostStart.Value)*Battery.C10*NumberOfBatteriesParallel.Value;
            // System voltage × 2.45 / 2, so 48 V gives 58.8.
            var batUBatOut = BatteryVoltage.Value*2.45/2;
            var powerMinLoad = charge*ln2/f/(1.0 - Math.Exp(-ln2/f*t))*batUBatOut;

            return powerMinLoad;
        }

        /// <summary>
        /// Usable energy as a percentage of the given consumption, to one decimal place: 5.8
        /// against 10 gives 58.0. A consumption of 0 yields an infinite or NaN double.
        /// </summary>
        public double DimensionierungProzentVerbrauch(double verbrauch)
        {
            return (100*(BatteryEnergie/verbrauch)).Round(1);
        }

        public void SetValueFromDb(Products_PVBatterieSystem dbObj)
        {
            // The battery reference must be loaded because its ID is read at the end of this
            // method to rebuild Battery.
            if (!dbObj.Products_PVBatteriesReference.IsLoaded)
            {
                dbObj.Products_PVBatteriesReference.Load();
            }

            CompanyName.Value = dbObj.Company.Name;
            IsUserDefined = dbObj.IsUserDefined.Value;
            CompanyId = dbObj.Company.ID;
            SystemId = dbObj.ID;
            SystemName.Value = dbObj.Name;
            NumberOfBatteriesParallel.Value = dbObj.NumberOfBatteriesParallel.Value;
            BatteryVoltage.Value = dbObj.BatteryVoltage.Value;
            NominalPower.Value = dbObj.NominalPower.Value;
            MaxCharge.Value = dbObj.MaxCharge.Value;
            MaxDischarge.Value = dbObj.MaxDischarge.Value;
            MaxSoc.Value = dbObj.MaxSoc.Value;
            MinSoc.Value = dbObj.MinSoc.Value;
            SocMin.Value = dbObj.SocMin.Value;
            SocBoostStart.Value = dbObj.SocBoostStart.Value;
            SocBoostEnd.Value = dbObj.SocBoostEnd.Value;
            SocFloatStart.Value = dbObj.SocFloatStart.Value;
            SocFullEnd.Value = dbObj.SocFullEnd.Value;
            SocEqualEnd.Value = dbObj.SocEqualEnd.Value;
            BoostDuration.Value = dbObj.BoostDuration.Value;
            DurationFull.Value = dbObj.DurationFull.Value;
            DurationEqualisation.Value = dbObj.DurationEqualisation.Value;
            CycleFull.Value = dbObj.CycleFull.Value;
            CycleEqualisation.Value = dbObj.CycleEqualisation.Value;
            // Clearing first is required because SortedDictionary.Add throws on a key that already
            // exists.
            EfficiencyPoints.Clear();
            EfficiencyPoints.Add(0.0, dbObj.E0.Value);
            EfficiencyPoints.Add(0.25, dbObj.E25.Value);
            EfficiencyPoints.Add(0.50, dbObj.E50.Value);
            EfficiencyPoints.Add(0.75,dbObj.E75.Value);
            EfficiencyPoints.Add(1.0,dbObj.E100.Value);
            EfficiencyPoints.Add(1.25,dbObj.E125.Value);

            // Battery is rebuilt from the record's own battery type, so BatteryType matches the
            // loaded system.
            using (var db = IoCFactory.Resolve<PvDbContext>())
            {
                var batterieService = new BatterieService {Context = db};
                Battery = new BatteryModel(batterieService.GetBatterieForCalculation(dbObj.Products_PVBatteries.ID));
            }
        }

        /// <summary>
        /// Returns every company ID mapped to its name, ordered by name. ToDictionary runs the
        /// query before the context is disposed.
        /// </summary>
        public Dictionary<Guid, string> GetAllCountries()
        {
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                return context.CompanySet.OrderBy(a => a.Name).ToDictionary(a => a.ID, a => a.Name);
            }
        }

        /// <summary>
        /// Looks up the company and battery in the caller's context so that the entities it
        /// attaches belong to that context; a missing match leaves the reference null. Saving is
        /// left to the caller, and IsUserDefined is not written.
        /// </summary>
        public void SaveToDb(Products_PVBatterieSystem batSys, PvDbContext context)
        {
            batSys.Company = context.CompanySet.FirstOrDefault(a => a.ID.Equals(CompanyId));
            batSys.Products_PVBatteries = context.Products.OfType<Products_PVBattery>().FirstOrDefault(a => a.ID.Equals(BatteryType.ID));
            batSys.Name = SystemName.Value;
            batSys.NumberOfBatteriesParallel = NumberOfBatteriesParallel.Value;
            batSys.BatteryVoltage = BatteryVoltage.Value;
            batSys.NominalPower = NominalPower.Value;
            batSys.MaxCharge = MaxCharge.Value;
            batSys.MaxDischarge = MaxDischarge.Value;
            batSys.MaxSoc = MaxSoc.Value;
            batSys.MinSoc = MinSoc.Value;
            batSys.SocMin = SocMin.Value;
            batSys.SocBoostStart = SocBoostStart.Value;
            batSys.SocBoostEnd = SocBoostEnd.Value;
            batSys.SocFloatStart = SocFloatStart.Value;
            batSys.SocFullEnd = SocFullEnd.Value;
            batSys.SocEqualEnd = SocEqualEnd.Value;
            batSys.BoostDuration = BoostDuration.Value;
            batSys.DurationFull = DurationFull.Value;
            batSys.DurationEqualisation = DurationEqualisation.Value;
            batSys.CycleFull = CycleFull.Value;
            batSys.CycleEqualisation = CycleEqualisation.Value;
            // The indexer throws KeyNotFoundException if any of these six keys has been removed
            // from EfficiencyPoints.
            batSys.E0 = EfficiencyPoints[0.0];
            batSys.E25 = EfficiencyPoints[0.25];
            batSys.E50 = EfficiencyPoints[0.50];
            batSys.E75 = EfficiencyPoints[0.75];
            batSys.E100 = EfficiencyPoints[1.0];
            batSys.E125 = EfficiencyPoints[1.25];
        }

        /// <summary>
        /// Saves under SystemName and resolves a clash with an existing user-defined record of the
        /// same name by asking the user.
        /// </summary>
        public void SaveAsToDb()
        {
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                // Only the first user-defined record with an equal name is considered.
                var exisitingSystem = context.Products.OfType<Products_PVBatterieSystem>().FirstOrDefault(a => a.Name.Equals(SystemName.Value) && a.IsUserDefined.Value);
                if (exisitingSystem != null)
                {
                    var dr = MessageBox.Show(Resources.RS_DatensatzMitGleicherBezeichnung, Resources.rs_Bestaetigung,
                        MessageBoxButtons.YesNoCancel);
                    if (dr == DialogResult.Cancel)
                    {
                        // Cancel leaves both the database and SystemId untouched.
                        return;
                    }

                    // No keeps the existing record and writes the settings into a newly created
                    // one with a fresh ID. Yes overwrites the existing record and points SystemId
                    // at it.
                    if (dr == DialogResult.No)
                    {
                        SystemId = Guid.NewGuid();
                        exisitingSystem = context.NewBatterySystem(SystemId);
                        // The empty new record is committed first, and the copied settings follow
                        // in the second SaveChanges below.
                        context.SaveChanges();
                    }
                    // For Yes this switches SystemId to the overwritten record; for No it
                    // reassigns the ID just generated.
                    SystemId = exisitingSystem.ID;
                    SaveToDb(exisitingSystem, context);
                    context.SaveChanges();
                }
                else
                {
                    // With no name clash, a new record with a fresh ID receives the settings.
                    SystemId = Guid.NewGuid();
                    var batSys = context.NewBatterySystem(SystemId);
                    SaveToDb(batSys, context);
                    context.SaveChanges();
                }
            }
        }

        /// <summary>
        /// Writes back only when SystemId names an existing user-defined record. Otherwise it
        /// returns silently, so records not flagged user-defined are never changed here.
        /// </summary>
        public void SaveToDb()
        {
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var batterieService = new BatterySystemService { Context = context };
                var batSys = batterieService.GetBatterySystemFromId(SystemId);
                if ((batSys == null) || !batSys.IsUserDefined.Value)
                {
                    return;
                }

                SaveToDb(batSys, context);
                context.SaveChanges();
            }
        }

    }
}
