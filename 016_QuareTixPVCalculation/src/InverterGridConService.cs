/*
 * Converts a grid-connected inverter product between its database entity and an editable view
 * model, and back again. Loading takes the product from the project file when one is there, or
 * else from the database by id. It then maps the entity, adds the efficiency points as percent and
 * the MPP trackers in position order, builds a sampled spline of the efficiency curve, and
 * multiplies several values by 100 or 1000 for display. SaveViewModel divides by the same factors
 * and replaces every tracker and efficiency-point row. SetNumberOfMPPTRacker and
 * EqualizeAllMppTrackerValues edit the tracker list in between, and validation runs the checks on
 * a separate verification model.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Serialization;
using AutoMapper;
using QuareTix.PV.DB;
using QuareTix.Simulation.MathHelpers;
using System.Linq.Expressions;
using QuareTix.Common;
namespace QuareTix.PV.Calculation
{
    public class InverterGridConService : ProductService, IInverterGridConService
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public InverterGridConService()
        {
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public InverterGridConService(IMainModuleContext context)
        {
            // Every repository and query in this class is built from Context, so database-backed
            // calls need this constructor or an assigned Context.
            Context = context;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DbInverterGridConViewModel GetGetInverterGridConViewModelByObject(Products_PVInvGridConn inv)
        {

            // AutoMapper's static CreateMap is registered again on each call, and Map then copies
            // every property whose name matches from the entity into a new view model.
            Mapper.CreateMap<Products_PVInvGridConn, DbInverterGridConViewModel>();

            DbInverterGridConViewModel dBInverterGridConViewModel = Mapper.Map<Products_PVInvGridConn, DbInverterGridConViewModel>(inv);
            
            // A new dictionary is created because the loop below uses Add, which throws on a key
            // that already exists; two field infos with the same FieldName would still throw.
            dBInverterGridConViewModel.NumericEditViewModels = new Dictionary<string, NumericEditViewModel>();
            // Cleared so that only the four captions appended at the end of this method remain, in
            // their fixed order.
            dBInverterGridConViewModel.MppGridCaptions.Clear();
            
            // Kennlinienpunkte einfügen
            foreach (InvEfficiencyPoint p in inv.InvEfficiencyPoints.Select(a => a).OrderBy(a => a.EtaX))
                dBInverterGridConViewModel.EfficiencyPoints.Add(
                    new TupelViewModel<double, double>()
                    {
                        Value1 = p.EtaX.Value,
                        Value2 = p.EtaY.Value * 100
                    });

            
            //  MPP-Tracker einfügen
            dBInverterGridConViewModel.MppTracker.Clear();
            // Trackers are sorted by Postion so that their index in MppTracker matches their
            // position, which SetNumberOfMPPTRacker and EqualizeAllMppTrackerValues rely on.
            Mapper.CreateMap<InvMPP, DBMppTracker>();
            foreach (InvMPP invmpp in inv.InvMPP.Select(a => a).OrderBy(a => a.Postion))
            {
                DBMppTracker t = Mapper.Map<InvMPP, DBMppTracker>(invmpp);
                dBInverterGridConViewModel.MppTracker.Add(t);
            }

            // Must run after the efficiency points are added, because the spline is built from
            // them and already uses percent values for Y.
            SetCapactiyCurrentSplineValues(dBInverterGridConViewModel);


            // Each entity field with metadata gets a numeric editor keyed by FieldName, with its
            // limits converted to float.
            List<ProductFieldInfo> l = GetFieldInfoForType(typeof(Products_PVInvGridConn));
            foreach (ProductFieldInfo field in l)
            {
                NumericEditViewModel v = new NumericEditViewModel()
                {
                    FieldDescriptionWithUnit = field.FieldDescriptionWithUnit,
                    FieldFactor = field.FieldFaktor,
                    FieldName = field.FieldName,
                    FieldMask = field.FieldMask,
                    Max = field.FieldMax.ToFloat(),
                    Min = field.FieldMin.ToFloat(),
                    FieldType = field.FieldType
                };

                dBInverterGridConViewModel.NumericEditViewModels.Add(v.FieldName, v);
            }

            // SetNumberOfMPPTRacker later compares this number with the list's count to decide
            // whether to add or remove trackers.
            dBInverterGridConViewModel.NumberOfMppTracker = dBInverterGridConViewModel.MppTracker.Count;
            // Display scaling that SaveViewModel undoes; for example MatchingEtaMPP20 0.98 becomes
            // 98 here and 98 / 100 = 0.98 on save, and StandbyConsumption 0.002 becomes 2 and is
            // divided by 1000 again.
            dBInverterGridConViewModel.MatchingEtaMPP20 = dBInverterGridConViewModel.MatchingEtaMPP20 * 100.0f;
            dBInverterGridConViewModel.MatchingEtaMPP100 = dBInverterGridConViewModel.MatchingEtaMPP100 * 100.0f;

            dBInverterGridConViewModel.StandbyConsumption = dBInverterGridConViewModel.StandbyConsumption * 1000.0f;
            dBInverterGridConViewModel.NightConsumption = dBInverterGridConViewModel.NightConsumption * 1000.0f;
            dBInverterGridConViewModel.ChangeOfEtaDependentOnVoltage = dBInverterGridConViewModel.ChangeOfEtaDependentOnVoltage * 100.0f;
            dBInverterGridConViewModel.FeedInFrom = dBInverterGridConViewModel.FeedInFrom * 1000.0f;
            // Products not marked user defined are shown read-only; a null IsUserDefined makes
            // .Value throw.
            dBInverterGridConViewModel.ReadOnly = !inv.IsUserDefined.Value;

            {
                // The captions are added in this order: MPPUmin, MPPUmax, MPPImax, Seriesonly. If
                // no field info has that name, field is null and the next line throws.
                ProductFieldInfo field = l.FirstOrDefault(a => a.FieldName.Equals("MPPUmin"));
                dBInverterGridConViewModel.MppGridCaptions.Add(field.FieldDescriptionWithUnit);
            }
            {
                ProductFieldInfo field = l.FirstOrDefault(a => a.FieldName.Equals("MPPUmax"));
                dBInverterGridConViewModel.MppGridCaptions.Add(field.FieldDescriptionWithUnit);
            }
            {
                ProductFieldInfo field = l.FirstOrDefault(a => a.FieldName.Equals("MPPImax"));
                dBInverterGridConViewModel.MppGridCaptions.Add(field.FieldDescriptionWithUnit);
            }
            {
                ProductFieldInfo field = l.FirstOrDefault(a => a.FieldName.Equals("Seriesonly"));
                dBInverterGridConViewModel.MppGridCaptions.Add(field.FieldDescriptionWithUnit);
            }           

            return dBInverterGridConViewModel;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void EqualizeAllMppTrackerValues(DbInverterGridConViewModel dbBatterieViewModel)
        {
            // Tracker 0 is the template, so the list needs at least one entry. Each later slot
            // gets a full copy of it with its own position i, so copy 2 has Postion 2.
            DBMppTracker baseTracker = dbBatterieViewModel.MppTracker[0];
            Mapper.CreateMap<DBMppTracker, DBMppTracker>();
            for (int i = 1; i < dbBatterieViewModel.MppTracker.Count; i++)
            {
                DBMppTracker temp = Mapper.Map<DBMppTracker, DBMppTracker>(baseTracker);
                // The copy gets a new ID, so every tracker keeps its own ID. On save they are
                // remapped to new InvMPP rows.
                temp.ID = Guid.NewGuid();
                temp.Postion = i;
                dbBatterieViewModel.MppTracker[i] = temp;
            }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DBBasicDataViewModel GetDBBasicDataViewModel(Guid id)
        {
            // A product loaded from the project file takes precedence; the database is only
            // queried by id when there is none, and First throws if no product matches.
            Product p = ProductFromProjectFile;
            if (p == null)
            {

                InverterGridConRepository materialRepository = new InverterGridConRepository(Context);

                InverterGridConSpecification spec = new InverterGridConSpecification()
                {
                    ProductID = id

                };

                p = materialRepository.GetBySpec<Products_PVInvGridConn>(spec).First();
            }
            return base.GetDBBasicDataViewModel(p);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public Products_PVInvGridConn GetInverterFromId(Guid id)
        {
            // Eager-loads the related data that the view model mapping reads. The result is null
            // when no inverter has this id.
            Products_PVInvGridConn inverter = Context.Products
                .OfType<Products_PVInvGridConn>()
                .Include(a => a.ProductType)
                .Include(a => a.Company)
                .Include(a => a.InvEfficiencyPoints)
                .Include(a => a.InvMPP)
                .FirstOrDefault(a => a.ID.Equals(id));
 
           return inverter;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public IQueryable<Products_PVInvGridConn> GetInverterQuery()
        {
            // The query runs only when the caller enumerates it, so filters added by the caller
            // are applied in the database.
            IQueryable<Products_PVInvGridConn> inverter = Context.Products
                .OfType<Products_PVInvGridConn>()
                .Include(a => a.ProductType)
                .Include(a => a.Company)
                .Include(a => a.InvMPP)
                .Include(a => a.InvEfficiencyPoints);
 
           return inverter;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DbInverterGridConViewModel GetInverterGridConViewModel(Guid id)
        {
            // The as cast yields null when the project-file product is of another type, and that
            // case also falls through to the database lookup.
            Products_PVInvGridConn p = ProductFromProjectFile as Products_PVInvGridConn;
            if (p == null)
            {
                
                InverterGridConRepository inverterGridConRepository = new InverterGridConRepository(Context);

                InverterGridConSpecification spec = new InverterGridConSpecification() 
                    {
                        ProductID = id

                    };

                p = inverterGridConRepository.FindInverterGridConBySpecification(spec).First();
                // The two collections are loaded here if they are not loaded yet, because
                // GetGetInverterGridConViewModelByObject reads both. A project-file product skips
                // this step.
                if (!p.InvMPP.IsLoaded)
                    p.InvMPP.Load();

                if (!p.InvEfficiencyPoints.IsLoaded)
                    p.InvEfficiencyPoints.Load();
            }

            return GetGetInverterGridConViewModelByObject(p);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void SaveDbBasicDataViewModel(DBBasicDataViewModel dbBasicDataViewModel)
        {

            InverterGridConRepository repository = new InverterGridConRepository(Context);

            InverterGridConSpecification spec = new InverterGridConSpecification()
            {
                ProductID = dbBasicDataViewModel.ID
            };

            // First throws if no product has the view model's ID. This method only changes the
            // loaded entity and does not call a save itself.
            Products_PVInvGridConn p = repository.GetBySpec<Products_PVInvGridConn>(spec).First();

            SetEntityValuesFromViewModel(p, dbBasicDataViewModel);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void SaveViewModel(DbInverterGridConViewModel dbInverterGridConViewModel)
        {
            InverterGridConRepository repository = new InverterGridConRepository(Context);

            InverterGridConSpecification spec = new InverterGridConSpecification()
            {
                ProductID = dbInverterGridConViewModel.ID
            };

            Products_PVInvGridConn p = repository.GetBySpec<Products_PVInvGridConn>(spec).First();

            // Daten aus dem ViewModel in das Datenbankmodell kopieren
            Mapper.CreateMap<DbInverterGridConViewModel, Products_PVInvGridConn>();
            // Every property with a matching name is overwritten, including the values scaled for
            // display; they are brought back to stored scale at the end of this method.
            Mapper.Map(dbInverterGridConViewModel, p);

            GenericRepository<InvMPP> mppRepository = new GenericRepository<InvMPP>(Context);

            // ToArray takes a snapshot, so removing entities does not change the collection while
            // it is being enumerated. All old trackers are dropped and rebuilt from the view
            // model.
            foreach (InvMPP mpp in p.InvMPP.ToArray())
            {
                mppRepository.Remove(mpp);
            }
            int i = 0;
            Mapper.CreateMap<DBMppTracker, InvMPP>();
            foreach (DBMppTracker mpp in dbInverterGridConViewModel.MppTracker)
            {
                // Each tracker becomes a new InvMPP row carrying the ID and Postion held in the
                // view model, in list order.
                InvMPP p2 = Mapper.Map<DBMppTracker, InvMPP>(mpp);
                mppRepository.Add(p2);
                p.InvMPP.Add(p2);
                i++;
            }

            GenericRepository<InvEfficiencyPoint> pointRepository = new GenericRepository<InvEfficiencyPoint>(Context);

            foreach (InvEfficiencyPoint p1 in p.InvEfficiencyPoints.ToArray())
            {
                pointRepository.Remove(p1);
            }

            foreach (TupelViewModel<double, double> point in dbInverterGridConViewModel.EfficiencyPoints)
            {
                // EtaY goes back from percent to a fraction, for example 96.5 becomes 0.965. Each
                // point gets a new ID because all old points were removed above.
                var newPoint = new InvEfficiencyPoint { ID = Guid.NewGuid(), EtaX = point.Value1, EtaY = point.Value2 / 100 };
                p.InvEfficiencyPoints.Add(newPoint);
                pointRepository.Add(newPoint);
            }
            // Undoes the display scaling of GetGetInverterGridConViewModelByObject by dividing by
            // the same factors, 100 or 1000.
            p.MatchingEtaMPP20 = p.MatchingEtaMPP20 / 100.0f;
            p.MatchingEtaMPP100 = p.MatchingEtaMPP100 / 100.0f;

            p.StandbyConsumption = p.StandbyConsumption / 1000.0f;
            p.NightConsumption = p.NightConsumption / 1000.0f;
            p.ChangeOfEtaDependentOnVoltage = p.ChangeOfEtaDependentOnVoltage / 100.0f;
            p.FeedInFrom = p.FeedInFrom / 1000.0f;

        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void SetCapactiyCurrentSplineValues(DbInverterGridConViewModel dbInvGridViewModel)
        {
            // X and Y lists for the spline. Index 0 holds the dummy start point, and the
            // efficiency points follow in list order.
            List<double> y = new List<double>();
            List<double> x = new List<double>();

            //------------------------------------------------------------------------
            // Einfügen dummy Start

            // Um das Problem des Spline-Interpolationsproblems 
            // (fehlende Randtangente) zu lösen wird am Startpunkt ein
            // Dummy-Punkt eingefügt
            x.Add(0);
            y.Add(0);

            foreach (TupelViewModel<double, double> point in dbInvGridViewModel.EfficiencyPoints)
            {
                x.Add(point.Value1);
                y.Add(point.Value2);
            }

            // Cleared first so that repeated calls replace the sampled curve instead of extending
            // it.
            dbInvGridViewModel.EfficiencyPointsSpline.Clear();
            Spline invSpline = new Spline(x.ToArray(), y.ToArray());

            // The curve is sampled at X = 0, 1, …, 99 with one unit between samples, giving
            // exactly 100 points for display.
            for (int i = 0; i < 100; i++)
            {
                dbInvGridViewModel.EfficiencyPointsSpline.Add(new TupelViewModel<double, double> { Value1 = i, Value2 = invSpline.GetY(i) });
            }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void SetNumberOfMPPTRacker(DbInverterGridConViewModel dbBatterieViewModel)
        {
            // Shrinking removes trackers from the end. For example, with 5 trackers and
            // NumberOfMppTracker 3, the loop removes index 4 and then index 3, and stops at i = 3.
            if (dbBatterieViewModel.NumberOfMppTracker < dbBatterieViewModel.MppTracker.Count())
            {
                int counter = dbBatterieViewModel.MppTracker.Count();
                for (int i = counter; i > dbBatterieViewModel.NumberOfMppTracker; i--)
                {
                    dbBatterieViewModel.MppTracker.RemoveAt(i - 1);
                }
            }
            // Growing appends copies of tracker 0 with new IDs and positions counter to
            // NumberOfMppTracker - 1. For example, going from 2 to 4 trackers adds positions 2 and
            // 3. This needs at least one existing tracker.
            if (dbBatterieViewModel.NumberOfMppTracker > dbBatterieViewModel.MppTracker.Count())
            {
                int counter = dbBatterieViewModel.MppTracker.Count();
                Mapper.CreateMap<DBMppTracker, DBMppTracker>();
                DBMppTracker next = dbBatterieViewModel.MppTracker[0];
                for (int i = counter; i < dbBatterieViewModel.NumberOfMppTracker; i++)
                {
                    DBMppTracker t = Mapper.Map<DBMppTracker, DBMppTracker>(next);
                    t.ID = Guid.NewGuid();
                    t.Postion = i;
                    dbBatterieViewModel.MppTracker.Add(t);
                }
            }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public Dictionary<string, string> ValidateInverterGridConViewModel(DbInverterGridConViewModel dbInverterGridConViewModel)
        {
            // CheckModules fills this dictionary, and it is returned as it is; an empty dictionary
            // means nothing was added by the checks.
            Dictionary<string, string> verification = new Dictionary<string, string>();
            List<ProductFieldInfo> l;

            Mapper.CreateMap<DbInverterGridConViewModel, PvInvGridConnVerificationModel>();

            PvInvGridConnVerificationModel v = Mapper.Map<DbInverterGridConViewModel, PvInvGridConnVerificationModel>(dbInverterGridConViewModel);
            // Field descriptions for the inverter fields carry a caption. The InvMPP fields added
            // after them only have a name and a unit.
            l = GetFieldInfoForType(typeof(Products_PVInvGridConn));

            foreach (ProductFieldInfo field in l)
            {
                FieldDescription fieldDescription = new FieldDescription()
                {
                    FieldName = field.FieldName,
                    Unit = field.FieldUnit,
                    FieldCaption = field.FieldDescription
                };
                v.FieldDescriptions.Add(fieldDescription);
            }

            l = GetFieldInfoForType(typeof(InvMPP));
            foreach (ProductFieldInfo field in l)
            {
                FieldDescription fieldDescription = new FieldDescription()
                {
                    FieldName = field.FieldName,
                    Unit = field.FieldUnit
                };
                v.FieldDescriptions.Add(fieldDescription);
            }

            Mapper.CreateMap<DBMppTracker, VerificationMPP>();
            foreach (DBMppTracker dbMpp in dbInverterGridConViewModel.MppTracker)
            {
                // The trackers are copied into the verification model in list order.
                VerificationMPP mpp = Mapper.Map<DBMppTracker, VerificationMPP>(dbMpp);
                v.MppList.Add(mpp);
            }

            foreach (TupelViewModel<double, double> point in dbInverterGridConViewModel.EfficiencyPoints)
            {
                // EtaY is divided by 100 here as it is on save, so the checks see the efficiency
                // points at stored scale and not in percent.
                v.EfficiencyPointsVerification.Add(new VerificationEfficiencyPoint()
                {
                    EtaX = point.Value1,
                    EtaY = point.Value2 / 100
                });
            }

            PVInvGridConnVerification verification1 = new PVInvGridConnVerification(v);
            verification1.CheckModules(verification, false);

            return verification;
        }
    }
}
