/*
 * Converts stored bidirectional inverter product records into objects for calculation and into
 * view models for editing. Records are read through a BatterieInvRepository over the inherited
 * Context. The single-item view model methods first use ProductFromProjectFile when it is set, and
 * return null if that product's ID differs from the requested one. Calculation objects receive
 * efficiency points sorted by EtaX and field/unit pairs from GetFieldInfoForType. Edit view models
 * additionally get percent-scaled points, a spline sampled across the curve, and numeric-edit
 * limits per field. Each mapping method registers its AutoMapper map right before mapping.
 */
#region Using Directives

using QuareTix.Common;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.DB;
using QuareTix.PV.ViewModels;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using QuareTix.Simulation.MathHelpers;
using System.Linq;
using QuareTix.Simulation;
using AutoMapper;
using System.Collections.ObjectModel;
using System.Data.Objects.DataClasses;

#endregion

namespace QuareTix.PV.Calculation
{
    public class BatterieInvService : ProductService
    {
        #region Methods

        /// <summary>
        /// Null input gives null. Otherwise AutoMapper copies matching properties, then the company
        /// name, efficiency curve and units are filled in by hand. Every efficiency point must have
        /// EtaX and EtaY set, since their Value is read.
        /// </summary>
        public BatterieInvDb2Calc DbObjectToCalcObject(Products_PVInvBidirectional dbInvBidirectional)
        {
            if (dbInvBidirectional == null)
            {
                return null;
            }
            List<ProductFieldInfo> fieldInfo = GetFieldInfoForType(typeof(Products_PVInvBidirectional));

            Mapper.CreateMap<Products_PVInvBidirectional, BatterieInvDb2Calc>();

            var viewModel = Mapper.Map<Products_PVInvBidirectional, BatterieInvDb2Calc>(dbInvBidirectional);
            viewModel.CompanyName = dbInvBidirectional.Company.Name;

            // Clearing first leaves EfficiencyCalc1 holding only this record's sorted points,
            // whatever the mapping put there.
            viewModel.EfficiencyCalc1.Clear();
            foreach (var point in
                dbInvBidirectional.InvBiDirectEfficiencyPoints.OrderBy(a => a.EtaX))
            {
                // Values stay in the stored scale here, whereas GetBatterieInvViewModel multiplies
                // them by 100.
                viewModel.EfficiencyCalc1.Add(new TupelViewModel<double, double>
                {
                    Value1 = point.EtaX.Value,
                    Value2 = point.EtaY.Value
                });
            }

            // Units are appended without clearing, one pair per field returned by
            // GetFieldInfoForType.
            foreach (var unitTuple in fieldInfo)
            {
                viewModel.Units.Add(new TupelViewModel<string, string>
                {
                    Value1 = unitTuple.FieldName,
                    Value2 = unitTuple.FieldUnit
                });
            }

            return viewModel;
        }

        /// <summary>
        /// A null idList selects every record; otherwise only records whose ID is in the list. The
        /// iterator is lazy: nothing is queried until the result is enumerated, and the query runs
        /// again on each enumeration.
        /// </summary>
        public IEnumerable<BatterieInvDb2Calc> GetAllBatterieInvForCalculation(List<Guid> idList)
        {
            var repository = new BatterieInvRepository(Context);
            var output = idList == null ? repository.GetAll() : repository.GetAll().Where(p => idList.Contains(p.ID));

            foreach (var d in output)
            {
                var bi = DbObjectToCalcObject(d);
                // DbObjectToCalcObject returns null only for null input, so this skips missing
                // records.
                if (bi != null)
                {
                    yield return bi;
                }
            }
        }

        public IEnumerable<BatterieInvDb2Calc> GetAllBatterieInvForCalculation()
        {
            return GetAllBatterieInvForCalculation(null);
        }

        /// <summary>
        /// Wraps the single ID in a list. FirstOrDefault stops the lazy enumeration after the first
        /// match and returns null when nothing matches.
        /// </summary>
        public BatterieInvDb2Calc GetBatterieInvForCalculation(Guid id)
        {
            List<Guid> idList;
            (idList = new List<Guid>()).Add(id);

            return GetAllBatterieInvForCalculation(idList).FirstOrDefault();
        }

        public DBBatterieInvViewModel GetBatterieInvViewModel(Guid id)
        {
            // Find the record in the database using a specification
            Products_PVInvBidirectional batterieInv = ProductFromProjectFile as Products_PVInvBidirectional;
            // Without a product from the project file, the record is fetched by ID. First throws
            // if no record matches.
            if (batterieInv == null)
            {
                var repository = new BatterieInvRepository(Context);
                var spec = new BatterieInvSpecification
                {
                    ProductID = id
                };

                batterieInv = repository.FindBatterieInvBySpecification(spec).First();
            }
            else
            {
                // A project-file product with a different ID is not replaced by a database lookup;
                // the caller gets null.
                if (!batterieInv.ID.Equals(id))
                {
                    return null;
                }
            }

            Mapper.CreateMap<Products_PVInvBidirectional, DBBatterieInvViewModel>();

            DBBatterieInvViewModel viewModel = Mapper.Map<Products_PVInvBidirectional, DBBatterieInvViewModel>(batterieInv);

            viewModel.NumericEditViewModels = new Dictionary<string, NumericEditViewModel>();
            viewModel.EfficiencyPointsSpline = new ObservableCollection<TupelViewModel<double, double>>();
            viewModel.EfficiencyPoints = new ObservableCollection<TupelViewModel<double, double>>();

            // The efficiency points are loaded explicitly before they are read.
            if (!batterieInv.InvBiDirectEfficiencyPoints.IsLoaded)
            {
                batterieInv.InvBiDirectEfficiencyPoints.Load();
            }

            EntityCollection<InvBiDirectEfficiencyPoints> eff = batterieInv.InvBiDirectEfficiencyPoints;
            var points = eff.Select(p => p).OrderBy(a => a.EtaX);
            // Scales to percent for display, e.g. EtaX 0.25 becomes 25. The same ordering is used
            // for both x and y so that pairs stay aligned.
            List<double> x = (points.Select(p => p.EtaX.Value * 100)).ToList();
            List<double> y = (points.Select(p => p.EtaY.Value * 100)).ToList();

            //Add Dummy first Node to prevent negative power values
            x.Insert(0, 0);
            y.Insert(0, 0);

            // The spline runs through the origin node followed by the measured points, all in
            // percent.
            var spline = new Spline(x.ToArray(), y.ToArray());

            //Add Viewmodel collection of all points
            foreach (InvBiDirectEfficiencyPoints e in points)
            {
                viewModel.EfficiencyPoints.Add(new TupelViewModel<double, double>
                {
                    Value1 = e.EtaX.Value * 100,
                    Value2 = e.EtaY.Value * 100
                });
            }

            //Add points calculated with spline interpolation
            for (int i = 5; i < 100; i++)
            {
                // Samples the spline at each whole percent from 5 to 99, giving 95 points.
                viewModel.EfficiencyPointsSpline.Add(new TupelViewModel<double, double>
                {
                    Value1 = i,
                    Value2 = spline.GetY((double)i)
                });
            }

            // One NumericEditViewModel is created per field. Min and Max are converted to float.
            // The dictionary is keyed by field name, so Add throws if a name repeats.
            List<ProductFieldInfo> fields = GetFieldInfoForType(typeof(Products_PVInvBidirectional));
            foreach (ProductFieldInfo infofield in fields)
            {
                NumericEditViewModel viewInfoField = new NumericEditViewModel
                {
                    FieldDescriptionWithUnit = infofield.FieldDescriptionWithUnit,
                    FieldFactor = infofield.FieldFaktor,
                    FieldName = infofield.FieldName,
                    FieldMask = infofield.FieldMask,
                    Max = infofield.FieldMax.ToFloat(),
                    Min = infofield.FieldMin.ToFloat()
                };

                viewModel.NumericEditViewModels.Add(viewInfoField.FieldName, viewInfoField);
            }

            return viewModel;
        }

        /// <summary>
        /// Always queries the database and ignores ProductFromProjectFile. First throws when no
        /// record has this ID.
        /// </summary>
        public Products_PVInvBidirectional GetBatterieInverter(Guid id)
        {
            var repository = new BatterieInvRepository(Context);
            var spec = new BatterieInvSpecification
            {
                ProductID = id
            };

            return (repository.FindBatterieInvBySpecification(spec).First());
        }

        /// <summary>
        /// Fills the pick lists with every company (ID, name) and every certificate (ID,
        /// description). It then resolves the product the same way GetBatterieInvViewModel does and
        /// copies its basic data.
        /// </summary>
        public DBBasicDataViewModel GetDBBasicDataViewModel(Guid id)
        {
            GenericRepository<Company> repository = new GenericRepository<Company>(Context);

            var companies = repository.GetAll();

            var viewModel = new DBBasicDataViewModel { AvailableCompanies = new ObservableCollection<KeyValuePair<Guid, string>>() };
            foreach (Company company in companies)
            {
                viewModel.AvailableCompanies.Add(new KeyValuePair<Guid, string>(company.ID, company.Name));
            }

            GenericRepository<Certificate> repositoryCert = new GenericRepository<Certificate>(Context);
            var certificates = repositoryCert.GetAll();
            viewModel.AvailableCertificates = new Dictionary<Guid, string>();
            foreach (Certificate cert in certificates)
            {
                viewModel.AvailableCertificates.Add(cert.ID, cert.Description);
            }

            // Find the record in the database using a specification
            var batterieInv = ProductFromProjectFile;
            if (batterieInv == null)
            {
                var repository1 = new BatterieInvRepository(Context);
                var spec = new BatterieInvSpecification
                {
                    ProductID = id
                };

                batterieInv = repository1.FindBatterieInvBySpecification(spec).First();
            }
            else if (!batterieInv.ID.Equals(id))
            {
                return null;
            }

            // Products that are not user-defined are shown read-only. IsUserDefined must have a
            // value.
            viewModel.ReadOnly = !batterieInv.IsUserDefined.Value;
            viewModel.UpdatedAt = batterieInv.UpdatedAt;
            viewModel.SelectedCertificates = new Dictionary<Guid, string>();
            // Unlike the efficiency points, certificates are loaded without checking IsLoaded
            // first.
            batterieInv.ProductCertificates.Load();
            foreach (ProductCertificate cert in batterieInv.ProductCertificates)
            {
                // Keys are the ProductCertificate link records' IDs, and the values are the linked
                // certificates' descriptions.
                viewModel.SelectedCertificates.Add(cert.ID, cert.Certificates.Description);
            }

            // Reads through the Company navigation property, which must be available on the
            // product.
            viewModel.CompanyID = batterieInv.Company.ID;
            viewModel.Name = batterieInv.Name;
            return viewModel;
        }

        #endregion
    }
}
