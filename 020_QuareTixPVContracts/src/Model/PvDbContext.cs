using System;
using System.IO;
using System.Runtime.Serialization;
using System.Collections.Generic;
using System.Data;
using System.Data.Objects;
using System.Data.Objects.DataClasses;
using System.Data.EntityClient;
using System.Dynamic;
using System.Linq;

using QuareTix;
using QuareTix.PV.ViewModels;
using QuareTix.Common;

namespace QuareTix.PV.Contracts.Model
{
    /// <summary>
    /// PvDbContext generated wrapper updated with functions, which are helpful for the application
    /// </summary>
    public partial class PvDbContext : ObjectContext, IUnitOfWork, IContext, IDisposable, IQueryableContext, IMainModuleContext
	{
        #region Sets
        /// <summary>
        /// Returns a System.Data.ObjectSet for the Certificate class.
        /// </summary>
        public IObjectSet<Certificate> CertificateSet
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                // Each set is created once on first access and reused, so all callers share the
                // same ObjectSet instance.
                if ((this._CertificateSet == null))
                {
                    this._CertificateSet = base.CreateObjectSet<Certificate>();
                }
                return this._CertificateSet;
            }
        }
        private IObjectSet<Certificate> _CertificateSet;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the Company class.
        /// </summary>
        public IObjectSet<Company> CompanySet
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._CompanySet == null))
                {
                    this._CompanySet = base.CreateObjectSet<Company>();
                }
                return this._CompanySet;
            }
        }
        private IObjectSet<Company> _CompanySet;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the Country class.
        /// </summary>
        public IObjectSet<Country> CountrySet
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._CountrySet == null))
                {
                    this._CountrySet = base.CreateObjectSet<Country>();
                }
                return this._CountrySet;
            }
        }
        private IObjectSet<Country> _CountrySet;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the DBVersion class.
        /// </summary>
        public IObjectSet<DBVersion> DBVersion
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._DBVersion == null))
                {
                    this._DBVersion = base.CreateObjectSet<DBVersion>();
                }
                return this._DBVersion;
            }
        }
        private IObjectSet<DBVersion> _DBVersion;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the ExclusiveAvailableProduct class.
        /// </summary>
        public IObjectSet<ExclusiveAvailableProduct> ExclusiveAvailableProductSet
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._ExclusiveAvailableProductSet == null))
                {
                    this._ExclusiveAvailableProductSet = base.CreateObjectSet<ExclusiveAvailableProduct>();
                }
                return this._ExclusiveAvailableProductSet;
            }
        }
        private IObjectSet<ExclusiveAvailableProduct> _ExclusiveAvailableProductSet;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the InvEfficiencyPoint class.
        /// </summary>
        public IObjectSet<InvEfficiencyPoint> InvEfficiencyPointSet
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._InvEfficiencyPointSet == null))
                {
                    this._InvEfficiencyPointSet = base.CreateObjectSet<InvEfficiencyPoint>();
                }
                return this._InvEfficiencyPointSet;
            }
        }
        private IObjectSet<InvEfficiencyPoint> _InvEfficiencyPointSet;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the InvMPP class.
        /// </summary>
        public IObjectSet<InvMPP> InvMPPs
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._InvMPPs == null))
                {
                    this._InvMPPs = base.CreateObjectSet<InvMPP>();
                }
                return this._InvMPPs;
            }
        }
        private IObjectSet<InvMPP> _InvMPPs;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the LocalizedCompanyName class.
        /// </summary>
        public IObjectSet<LocalizedCompanyName> LocalizedCompanyNameSet
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._LocalizedCompanyNameSet == null))
                {
                    this._LocalizedCompanyNameSet = base.CreateObjectSet<LocalizedCompanyName>();
                }
                return this._LocalizedCompanyNameSet;
            }
        }
        private IObjectSet<LocalizedCompanyName> _LocalizedCompanyNameSet;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the LocalizedProductName class.
        /// </summary>
        public IObjectSet<LocalizedProductName> LocalizedProductNameSet
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._LocalizedProductNameSet == null))
                {
                    this._LocalizedProductNameSet = base.CreateObjectSet<LocalizedProductName>();
                }
                return this._LocalizedProductNameSet;
            }
        }
        private IObjectSet<LocalizedProductName> _LocalizedProductNameSet;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the NotAvailableProduct class.
        /// </summary>
        public IObjectSet<NotAvailableProduct> NotAvailableProductSet
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._NotAvailableProductSet == null))
                {
                    this._NotAvailableProductSet = base.CreateObjectSet<NotAvailableProduct>();
                }
                return this._NotAvailableProductSet;
            }
        }
        private IObjectSet<NotAvailableProduct> _NotAvailableProductSet;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the ProductCertificate class.
        /// </summary>
        public IObjectSet<ProductCertificate> ProductCertificateSet
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._ProductCertificateSet == null))
                {
                    this._ProductCertificateSet = base.CreateObjectSet<ProductCertificate>();
                }
                return this._ProductCertificateSet;
            }
        }
        private IObjectSet<ProductCertificate> _ProductCertificateSet;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the Product class.
        /// </summary>
        public IObjectSet<Product> Products
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._Products == null))
                {
                    this._Products = base.CreateObjectSet<Product>();
                }
                return this._Products;
            }
        }
        private IObjectSet<Product> _Products;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the ProductType class.
        /// </summary>
        public IObjectSet<ProductType> ProductTypeSet
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._ProductTypeSet == null))
                {
                    this._ProductTypeSet = base.CreateObjectSet<ProductType>();
                }
                return this._ProductTypeSet;
            }
        }
        private IObjectSet<ProductType> _ProductTypeSet;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the PV_CellType class.
        /// </summary>
        public IObjectSet<PV_CellType> PV_CellTypeSet
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._PV_CellTypeSet == null))
                {
                    this._PV_CellTypeSet = base.CreateObjectSet<PV_CellType>();
                }
                return this._PV_CellTypeSet;
            }
        }
        private IObjectSet<PV_CellType> _PV_CellTypeSet;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the BatteryApplications class.
        /// </summary>
        public IObjectSet<BatteryApplications> BatteryApplications
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._BatteryApplications == null))
                {
                    this._BatteryApplications = base.CreateObjectSet<BatteryApplications>();
                }
                return this._BatteryApplications;
            }
        }
        private IObjectSet<BatteryApplications> _BatteryApplications;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the BatteryConstructions class.
        /// </summary>
        public IObjectSet<BatteryConstructions> BatteryConstructions
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._BatteryConstructions == null))
                {
                    this._BatteryConstructions = base.CreateObjectSet<BatteryConstructions>();
                }
                return this._BatteryConstructions;
            }
        }
        private IObjectSet<BatteryConstructions> _BatteryConstructions;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the BatteryNorms class.
        /// </summary>
        public IObjectSet<BatteryNorms> BatteryNorms
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._BatteryNorms == null))
                {
                    this._BatteryNorms = base.CreateObjectSet<BatteryNorms>();
                }
                return this._BatteryNorms;
            }
        }
        private IObjectSet<BatteryNorms> _BatteryNorms;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the BatteryTypes class.
        /// </summary>
        public IObjectSet<BatteryTypes> BatteryTypes
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._BatteryTypes == null))
                {
                    this._BatteryTypes = base.CreateObjectSet<BatteryTypes>();
                }
                return this._BatteryTypes;
            }
        }
        private IObjectSet<BatteryTypes> _BatteryTypes;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the GeneratorFuelConsumptions class.
        /// </summary>
        public IObjectSet<GeneratorFuelConsumptions> GeneratorFuelConsumptions
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._GeneratorFuelConsumptions == null))
                {
                    this._GeneratorFuelConsumptions = base.CreateObjectSet<GeneratorFuelConsumptions>();
                }
                return this._GeneratorFuelConsumptions;
            }
        }
        private IObjectSet<GeneratorFuelConsumptions> _GeneratorFuelConsumptions;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the InvBiDirectEfficiencyPoints class.
        /// </summary>
        public IObjectSet<InvBiDirectEfficiencyPoints> InvBiDirectEfficiencyPoints
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._InvBiDirectEfficiencyPoints == null))
                {
                    this._InvBiDirectEfficiencyPoints = base.CreateObjectSet<InvBiDirectEfficiencyPoints>();
                }
                return this._InvBiDirectEfficiencyPoints;
            }
        }
        private IObjectSet<InvBiDirectEfficiencyPoints> _InvBiDirectEfficiencyPoints;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the BatterieCapacityCurrentPoints class.
        /// </summary>
        public IObjectSet<BatterieCapacityCurrentPoints> BatterieCapacityCurrentPoints
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._BatterieCapacityCurrentPoints == null))
                {
                    this._BatterieCapacityCurrentPoints = base.CreateObjectSet<BatterieCapacityCurrentPoints>();
                }
                return this._BatterieCapacityCurrentPoints;
            }
        }
        private IObjectSet<BatterieCapacityCurrentPoints> _BatterieCapacityCurrentPoints;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the BatteryFenceConstructions class.
        /// </summary>
        public IObjectSet<BatteryFenceConstructions> BatteryFenceConstructions
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._BatteryFenceConstructions == null))
                {
                    this._BatteryFenceConstructions = base.CreateObjectSet<BatteryFenceConstructions>();
                }
                return this._BatteryFenceConstructions;
            }
        }
        private IObjectSet<BatteryFenceConstructions> _BatteryFenceConstructions;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the Fuels class.
        /// </summary>
        public IObjectSet<Fuels> Fuels
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._Fuels == null))
                {
                    this._Fuels = base.CreateObjectSet<Fuels>();
                }
                return this._Fuels;
            }
        }
        private IObjectSet<Fuels> _Fuels;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the PrimaryEnergyUnits class.
        /// </summary>
        public IObjectSet<PrimaryEnergyUnits> PrimaryEnergyUnits
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._PrimaryEnergyUnits == null))
                {
                    this._PrimaryEnergyUnits = base.CreateObjectSet<PrimaryEnergyUnits>();
                }
                return this._PrimaryEnergyUnits;
            }
        }
        private IObjectSet<PrimaryEnergyUnits> _PrimaryEnergyUnits;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the TariffConcept class.
        /// </summary>
        public IObjectSet<TariffConcept> TariffConcepts
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._TariffConcepts == null))
                {
                    this._TariffConcepts = base.CreateObjectSet<TariffConcept>();
                }
                return this._TariffConcepts;
            }
        }
        private IObjectSet<TariffConcept> _TariffConcepts;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the Tariff class.
        /// </summary>
        public IObjectSet<Tariff> Tariffs
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._Tariffs == null))
                {
                    this._Tariffs = base.CreateObjectSet<Tariff>();
                }
                return this._Tariffs;
            }
        }
        private IObjectSet<Tariff> _Tariffs;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the State class.
        /// </summary>
        public IObjectSet<State> States
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._States == null))
                {
                    this._States = base.CreateObjectSet<State>();
                }
                return this._States;
            }
        }
        private IObjectSet<State> _States;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the TariffRangeValue class.
        /// </summary>
        public IObjectSet<TariffRangeValue> TariffRangeValues
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._TariffRangeValues == null))
                {
                    this._TariffRangeValues = base.CreateObjectSet<TariffRangeValue>();
                }
                return this._TariffRangeValues;
            }
        }
        private IObjectSet<TariffRangeValue> _TariffRangeValues;
    
        /// <summary>
        /// Returns a System.Data.ObjectSet for the UtilityCompany class.
        /// </summary>
        public IObjectSet<UtilityCompany> UtilityCompanies
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                if ((this._UtilityCompanies == null))
                {
                    this._UtilityCompanies = base.CreateObjectSet<UtilityCompany>();
                }
                return this._UtilityCompanies;
            }
        }
        private IObjectSet<UtilityCompany> _UtilityCompanies;
        #endregion
        #region AddTo-Functions
        /// <summary>
        /// Deprecated Method for adding a new object to the CertificateSet EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToCertificateSet(Certificate certificate)
        {
            base.AddObject("CertificateSet", certificate);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the CompanySet EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToCompanySet(Company company)
        {
            base.AddObject("CompanySet", company);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the CountrySet EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToCountrySet(Country country)
        {
            base.AddObject("CountrySet", country);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the DBVersion EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToDBVersion(DBVersion dBVersion)
        {
            base.AddObject("DBVersion", dBVersion);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the ExclusiveAvailableProductSet EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToExclusiveAvailableProductSet(ExclusiveAvailableProduct exclusiveAvailableProduct)
        {
            base.AddObject("ExclusiveAvailableProductSet", exclusiveAvailableProduct);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the InvEfficiencyPointSet EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToInvEfficiencyPointSet(InvEfficiencyPoint invEfficiencyPoint)
        {
            base.AddObject("InvEfficiencyPointSet", invEfficiencyPoint);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the InvMPPs EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToInvMPPs(InvMPP invMPP)
        {
            base.AddObject("InvMPPs", invMPP);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the LocalizedCompanyNameSet EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToLocalizedCompanyNameSet(LocalizedCompanyName localizedCompanyName)
        {
            base.AddObject("LocalizedCompanyNameSet", localizedCompanyName);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the LocalizedProductNameSet EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToLocalizedProductNameSet(LocalizedProductName localizedProductName)
        {
            base.AddObject("LocalizedProductNameSet", localizedProductName);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the NotAvailableProductSet EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToNotAvailableProductSet(NotAvailableProduct notAvailableProduct)
        {
            base.AddObject("NotAvailableProductSet", notAvailableProduct);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the ProductCertificateSet EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToProductCertificateSet(ProductCertificate productCertificate)
        {
            base.AddObject("ProductCertificateSet", productCertificate);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the Products EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToProducts(Product product)
        {
            base.AddObject("Products", product);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the ProductTypeSet EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToProductTypeSet(ProductType productType)
        {
            base.AddObject("ProductTypeSet", productType);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the PV_CellTypeSet EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToPV_CellTypeSet(PV_CellType pV_CellType)
        {
            base.AddObject("PV_CellTypeSet", pV_CellType);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the BatteryApplications EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToBatteryApplications(BatteryApplications batteryApplications)
        {
            base.AddObject("BatteryApplications", batteryApplications);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the BatteryConstructions EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToBatteryConstructions(BatteryConstructions batteryConstructions)
        {
            base.AddObject("BatteryConstructions", batteryConstructions);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the BatteryNorms EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToBatteryNorms(BatteryNorms batteryNorms)
        {
            base.AddObject("BatteryNorms", batteryNorms);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the BatteryTypes EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToBatteryTypes(BatteryTypes batteryTypes)
        {
            base.AddObject("BatteryTypes", batteryTypes);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the GeneratorFuelConsumptions EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToGeneratorFuelConsumptions(GeneratorFuelConsumptions generatorFuelConsumptions)
        {
            base.AddObject("GeneratorFuelConsumptions", generatorFuelConsumptions);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the InvBiDirectEfficiencyPoints EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToInvBiDirectEfficiencyPoints(InvBiDirectEfficiencyPoints invBiDirectEfficiencyPoints)
        {
            base.AddObject("InvBiDirectEfficiencyPoints", invBiDirectEfficiencyPoints);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the BatterieCapacityCurrentPoints EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToBatterieCapacityCurrentPoints(BatterieCapacityCurrentPoints batterieCapacityCurrentPoints)
        {
            base.AddObject("BatterieCapacityCurrentPoints", batterieCapacityCurrentPoints);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the BatteryFenceConstructions EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToBatteryFenceConstructions(BatteryFenceConstructions batteryFenceConstructions)
        {
            base.AddObject("BatteryFenceConstructions", batteryFenceConstructions);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the Fuels EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToFuels(Fuels fuels)
        {
            base.AddObject("Fuels", fuels);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the PrimaryEnergyUnits EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToPrimaryEnergyUnits(PrimaryEnergyUnits primaryEnergyUnits)
        {
            base.AddObject("PrimaryEnergyUnits", primaryEnergyUnits);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the TariffConcepts EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToTariffConcepts(TariffConcept tariffConcept)
        {
            base.AddObject("TariffConcepts", tariffConcept);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the Tariffs EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToTariffs(Tariff tariff)
        {
            base.AddObject("Tariffs", tariff);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the States EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToStates(State state)
        {
            base.AddObject("States", state);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the TariffRangeValues EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToTariffRangeValues(TariffRangeValue tariffRangeValue)
        {
            base.AddObject("TariffRangeValues", tariffRangeValue);
        }
    
        /// <summary>
        /// Deprecated Method for adding a new object to the UtilityCompanies EntitySet. Consider using the .Add method of the associated ObjectSet<T> property instead.
        /// </summary>
        public void AddToUtilityCompanies(UtilityCompany utilityCompany)
        {
            base.AddObject("UtilityCompanies", utilityCompany);
        }
        #endregion

        #region DbContext implementation

        /// <summary>
        /// Returns an object set for a given entity type
        /// </summary>
        /// <typeparam name="TEntity">EntitySet base type</typeparam>
        /// <returns>Object set for TEntity</returns>
        public new IObjectSet<TEntity> CreateObjectSet<TEntity>() where TEntity : class, new()
        {
            return base.CreateObjectSet<TEntity>();
        }

        /// <summary>
        /// Set changes on a basic EntityObject with basic properties
        /// </summary>
        /// <typeparam name="TEntity">Entity type</typeparam>
        /// <param name="item">Changing item</param>
        public void SetChanges<TEntity>(TEntity item) where TEntity : class, new()
        {
            // ApplyCurrentValues copies scalar values onto the tracked entity with the same key;
            // the item must share a key with an entity already in the context.
            base.CreateObjectSet<TEntity>().ApplyCurrentValues(item);
        }

        #endregion

        #region Query methods

        /// <summary>
        /// Instantiates new collection database connection based on a file
        /// </summary>
        /// <param name="fileName">New or exiting ECSB collection</param>
        /// <returns>The new collection database connection</returns>
        public static PvDbContext NewInstance(string fileName)
        {
            // The file name is placed directly into the provider connection string, so the caller
            // must pass a path without characters that the connection string syntax would
            // interpret.
            string temp = string.Format("Data Source={0}", fileName);

            // The metadata resources must match the embedded model names in this assembly, or the
            // connection fails when it is first opened.
            return new PvDbContext(new EntityConnectionStringBuilder()
            {
                Provider = "System.Data.SqlServerCe.4.0",
                Metadata = @"res://QuareTix.PV.Contracts/EfModel.csdl|" +
                    @"res://QuareTix.PV.Contracts/EfModel.ssdl|" +
                    @"res://QuareTix.PV.Contracts/EfModel.msl",
                ProviderConnectionString = temp
            }.ToString());
        }

        /// <summary>
        /// Returns the highest updated date of the company dataset
        /// </summary>
        /// <returns>The highest updated DateTime</returns>
        public DateTime GetNewestCompanyDate()
        {
            // The fixed 1990 date is the floor of the result: with no matching company, that date
            // is returned instead of an exception or a minimum value.
            List<DateTime> dates = new List<DateTime>() { new DateTime(1990, 1, 1) };
            // The list is materialized before ordering, so the sort runs in memory over every non
            // user defined company.
            Company temp = this.CompanySet.Where(c => c.IsUserDefined == false).Select(c => c).ToList().OrderBy(c => c.UpdatedAt).LastOrDefault();
            if (temp != null)
            {
                dates.Add(Convert.ToDateTime(temp.UpdatedAt));
            }
            return dates.OrderBy(c => c).Last();
        }

        /// <summary>
        /// Returns the highest updated date of the main datasets
        /// </summary>
        /// <returns>The highest updated DateTime</returns>
        public DateTime GetNewestEntry()
        {
            List<DateTime> dates = new List<DateTime>();

            dates.Add(new DateTime(1990, 1, 1));
            // Unlike the other lines this uses Last, so an empty company table throws here instead
            // of falling back.
            dates.Add(this.CompanySet.Select(c => c.UpdatedAt).OrderBy(c => c).ToArray().Last());
            // LastOrDefault on an empty selection adds the default value of UpdatedAt; since the
            // 1990 floor is also in the list, the maximum is unaffected when that default is
            // earlier.
            dates.Add(this.Products.OfType<Products_PVModule>().Where(c => c.IsUserDefined == false).Select(c => c.UpdatedAt).OrderBy(c => c).ToArray().LastOrDefault());
            dates.Add(this.Products.OfType<Products_PVInvGridConn>().Where(c => c.IsUserDefined == false).Select(c => c.UpdatedAt).OrderBy(c => c).ToArray().LastOrDefault());
            dates.Add(this.Products.OfType<Products_Generator>().Where(c => c.IsUserDefined == false).Select(c => c.UpdatedAt).OrderBy(c => c).ToArray().LastOrDefault());
            dates.Add(this.Products.OfType<Products_PVBattery>().Where(c => c.IsUserDefined == false).Select(c => c.UpdatedAt).OrderBy(c => c).ToArray().LastOrDefault());
            dates.Add(this.Products.OfType<Products_PVInvBidirectional>().Where(c => c.IsUserDefined == false).Select(c => c.UpdatedAt).OrderBy(c => c).ToArray().LastOrDefault());
            dates.Add(this.Tariffs.Where(c => c.IsUserDefined == false).Select(c => c.UpdatedAt).OrderBy(c => c).ToArray().LastOrDefault());
            dates.Add(this.Tariffs.Where(c => c.IsUserDefined == false).Select(c => c.UpdatedAt).OrderBy(c => c).ToArray().LastOrDefault());
            dates.Add(this.States.Where(c => c.IsUserDefined == false).Select(c => c.UpdatedAt).OrderBy(c => c).ToArray().LastOrDefault());
            
            dates.Add(GetNewestCompanyDate());
            // The result is the latest of all collected dates, e.g. products from last year and a
            // tariff from today give today.
            return dates.OrderBy(c => c).Last();
        }

        /// <summary>
        /// Returns if a company already exists
        /// </summary>
        /// <param name="id">ID of the company</param>
        /// <returns>If the company already exists</returns>
        public bool HasCompany(Guid id)
        {
            // The matching companies are loaded into a list before counting, so each call reads
            // every matching row.
            return this.CompanySet.Where(c => c.ID.Equals(id)).Select(c => c).ToList().Count() > 0;
        }
    
        /// <summary>
        /// Returns if a product already exists
        /// </summary>
        /// <param name="id">ID of the Product</param>
        /// <returns>If the Product already exists</returns>
        public bool HasProduct<T>(Guid id) where T : Product
        {
            return (from p in this.Products.OfType<T>()
                    where p.ID.Equals(id)
                    select p).ToList().Count() > 0;
        }

        /// <summary>
        /// Returns the updated date of the newest product of a product type
        /// </summary>
        /// <typeparam name="T">Product type</typeparam>
        /// <returns>The updated DateTime of the newest product</returns>
        public DateTime GetNewestProductType<T>() where T : Product
        {
            Type typ = typeof(T);
            List<DateTime> dates = new List<DateTime>() { new DateTime(1990, 1, 1) };
            // Only types deriving directly from Product are considered; a deeper subclass returns
            // the 1990 floor.
            if (typ.BaseType.Equals(typeof(Product)))
            {
                Product temp = this.Products.OfType<T>().Where(c => c.IsUserDefined == false).Select(c => c).ToList().OrderBy(c => c.UpdatedAt).LastOrDefault();
                if (temp != null)
                {
                    dates.Add(Convert.ToDateTime(temp.UpdatedAt));
                }
            }
            // Last is taken without sorting, which is correct here because the list holds at most
            // the floor followed by the newest product date.
            return dates.Last();
        }

        /// <summary>
        /// Creates a new product based in the batterie temple
        /// </summary>
        /// <param name="id">ID of the new product</param>
        public Products_PVBatterieSystem NewBatterySystem(Guid id)
        {
            Products_PVBatterieSystem temp = new Products_PVBatterieSystem();
            temp.ID = id;
            // InitNewProduct sets the company to the PV default; the next line overrides it with
            // the utility company.
            this.InitNewProduct(temp, DBProductTypeInfo.PvBatterieSystemId);

            temp.Company = this.CompanySet.Where(c => c.ID.Equals(DBProductTypeInfo.UtilityCompanyId)).First();

            // FirstOrDefault leaves the linked battery null if that record is not present.
            temp.Products_PVBatteries = this.Products.OfType<Products_PVBattery>().Where(c => c.ID.Equals(new Guid("2ab778fd-0b05-49cd-9458-16faa6e2e656"))).FirstOrDefault();

            temp.NominalPower = 2000; //W
            temp.MaxCharge = 2200.0; //A
            temp.MaxDischarge = 2200.0; //A
            temp.BatteryVoltage = 24.0; //V
            temp.NumberOfBatteriesParallel = 1; //Stk
            temp.E0 = 0.8; //%
            temp.E25 = 0.9; //%
            temp.E50 = 0.95; //%
            temp.E75 = 0.97; //%
            temp.E100 = 0.98; //%
            temp.E125 = 0.96; //%
            temp.MaxSoc = 0.95; //%
            // These state of charge limits are fractions of 1, so 0.95 means 95 percent.
            temp.MinSoc = 0.6; //%  
            temp.SocMin = 0.2; //%
            temp.SocBoostStart = 0.8; //%
            temp.SocBoostEnd = 0.9; //%
            temp.SocFloatStart = 0.96; //%
            temp.SocFullEnd = 0.97; //%
            temp.SocEqualEnd = 1.0; //%
            temp.BoostDuration = 2.0; //h
            temp.DurationFull = 5.0; //h
            temp.DurationEqualisation = 10.0; //h
            temp.CycleFull = 14.0; //d
            temp.CycleEqualisation = 180.0; //d

            this.Products.AddObject(temp);
            return temp;
        }

        /// <summary>
        /// Creates a new company
        /// </summary>
        /// <param name="id">Unique identifier for the company</param>
        /// <returns>The new company</returns>
        public Company NewCompany(Guid id) 
        {
            // The version starts at 1 and timestamps use local time, as with the other records
            // created here.
            Company temp = new Company();
            temp.ID = id;
            temp.CreatedAt = DateTime.Now;
            temp.CreatedBy = Environment.UserName;
            temp.UpdatedAt = DateTime.Now;
            temp.Version = 1;
            temp.Description = String.Empty;
            temp.ShortName = String.Empty;
            temp.Webseite = String.Empty;
            temp.UpdatedBy = String.Empty;

            this.CompanySet.AddObject(temp);
            return temp;
        }

        /// <summary>
        /// Returns a serialized representation of a product
        /// </summary>
        /// <typeparam name="T">Product</typeparam>
        /// <returns>A serialized deep clone of the product</returns>
        public T DataContractSerialization<T>(T obj)
        {
            // The entity is detached before serialization so that the serializer sees a plain
            // object graph rather than one tracked by this context; it is attached again
            // afterwards in its previous state, so the source stays tracked by this context when
            // the method returns.
            ObjectStateEntry sourceEntry = this.ObjectStateManager.GetObjectStateEntry(obj);
            EntityState sourceState = sourceEntry.State;
            string sourceSetName = sourceEntry.EntitySet.Name;
            this.Detach(obj);
            DataContractSerializer ser = new DataContractSerializer(obj.GetType());
            MemoryStream memoryStream = new MemoryStream();

            ser.WriteObject(memoryStream, obj);
            memoryStream.Position = 0;
            // The round trip through DataContractSerializer yields a new instance whose serialized
            // members match the source, which is what makes the result a deep clone rather than a
            // shared reference.
            T result = (T)ser.ReadObject(memoryStream);
            // A source that was added is added again; otherwise re-attaching uses the source's
            // existing EntityKey and restores a modified state. The clone gets its key cleared
            // so the context can later add it as a new object instead of treating it as the
            // existing row.
            if (sourceState == EntityState.Added)
            {
                (obj as EntityObject).EntityKey = null;
                this.AddObject(sourceSetName, obj);
            }
            else
            {
                this.Attach(obj as IEntityWithKey);
                if (sourceState == EntityState.Modified)
                {
                    this.ObjectStateManager.ChangeObjectState(obj, EntityState.Modified);
                }
            }
            (result as EntityObject).EntityKey = null;

            return result;
        }

        /// <summary>
        /// Return a new dataset with spezified properties for a pv module
        /// </summary>
        /// <returns>New PV module dataset</returns>
        public Products_PVModule NewPvModule(Guid id)
        {
            // The object is only built and returned; it is not added to the context, so the caller
            // must add it before saving.
            Products_PVModule temp = new Products_PVModule()
            {
                ID = id,
                CreatedAt = DateTime.Now,
                CreatedBy = Environment.UserName,
                UpdatedAt = DateTime.Now,
                ProductType = this.ProductTypeSet.Where(p => p.ID.Equals(DBProductTypeInfo.PvModuleId)).First(),
                Company = this.CompanySet.Where(c => c.ID.Equals(DBProductTypeInfo.PvCompanyId)).First()
            };

            return temp;
        }

        /// <summary>
        /// Setup a new product
        /// </summary>
        /// <param name="product">Product which should initialisized</param>
        /// <param name="productTypeId">ID of the product type</param>
        private void InitNewProduct(Product product, Guid productTypeId)
        {
                product.Name = "New product";
                product.Version = 1;
                product.CreatedAt = DateTime.Now;
                product.CreatedBy = Environment.UserName;
                product.UpdatedAt = DateTime.Now;

                // First throws if the product type or default company is missing from the
                // catalogue.
                product.ProductType = this.ProductTypeSet.Where(p => p.ID.Equals(productTypeId)).First();
                product.Company = this.CompanySet.Where(c => c.ID.Equals(DBProductTypeInfo.PvCompanyId)).First();

                product.IsCorrupted = false;
                product.ShortName = String.Empty;
                product.IsAvailable = true;
                product.Description = String.Empty;
                product.IsUserDefined = true;
        }

        /// <summary>
        /// Create a new Generator dataset with template values
        /// </summary>
        /// <returns>New Generator dataset</returns>
        public Products_Generator NewProducts_GeneratorFromTemplate(Guid id)
        {
                Products_Generator product =
                    new Products_Generator()
                    {
                        ID = id,
                        AC_MaxPower = -1.0,
                        AC_RatedCurrent = -1.0,
                        AC_RatedVoltage = 230.0,
                        AC_RatedPower = 24,
                        NumberOfPhases = 3
                    };

                // The template values above are set first; InitNewProduct then fills the shared
                // fields and marks the product as user defined.
                this.InitNewProduct(product, DBProductTypeInfo.GeneratorId);

                // Fuel consumption
                GeneratorFuelConsumptions temp =
                    new GeneratorFuelConsumptions()
                    {
                        ID = Guid.NewGuid(),
                        Proz = 25,
                        FuelAmount = 3.9
                    };
                product.GeneratorFuelConsumptions.Add(temp);

                temp =
                    new GeneratorFuelConsumptions()
                    {
                        ID = Guid.NewGuid(),
                        Proz = 50,
                        FuelAmount = 3.9
                    };
                product.GeneratorFuelConsumptions.Add(temp);

                temp =
                    new GeneratorFuelConsumptions()
                    {
                        ID = Guid.NewGuid(),
                        Proz = 75,
                        FuelAmount = 3.9
                    };
                product.GeneratorFuelConsumptions.Add(temp);

                temp =
                    new GeneratorFuelConsumptions()
                    {
                        ID = Guid.NewGuid(),
                        Proz = 100,
                        FuelAmount = 3.9
                    };
                product.GeneratorFuelConsumptions.Add(temp);

                // First throws if the diesel fuel row is missing; this generator is not added to
                // the context here, unlike the battery and bidirectional templates.
                product.Fuels = this.Fuels.Where(f => f.ID.Equals(DBProductTypeInfo.DieselId)).First();
            

            return product;
        }

        /// <summary>
        /// Create a new Products_PVInvBidirectional dataset with template values
        /// </summary>
        /// <returns>New bidirectional inverter dataset</returns>
        public Products_PVInvBidirectional NewProducts_PVInvBidirectionalFromTemplate(Guid id)
        {
                Products_PVInvBidirectional product = new Products_PVInvBidirectional()
                {
                    ID = id
                };
                this.InitNewProduct(product, DBProductTypeInfo.PvInvBidirectionalId);
                product.AC_RatedVoltage = 230.0;
                product.AC_RatedPower_25C = 2000.0;
                product.AC_30MinPower = 2500.0;
                product.AC_60MinPower = 2250.0;
                product.AC_MaxGenCurrent = 25.0;
                product.Batt_MaxInputVoltage = 15.6;
                product.Batt_MinInputVoltage = 8.4;
                product.Batt_RatedInputVoltage = 12.0;
                product.Batt_MaxCurrent = 180.0;
                product.Consumption_WithoutLast = 21.0;
                product.Consumption_Standby = 6.0;
                product.AC_RatedVoltageFrom = 202.0;
                product.AC_RatedVoltageTo = 253.0;

                // Efficiency
                InvBiDirectEfficiencyPoints temp = new InvBiDirectEfficiencyPoints()
                {
                    ID = Guid.NewGuid(),
                    EtaX = 0.050,
                    EtaY = 0.801
                };
                product.InvBiDirectEfficiencyPoints.Add(temp);

                temp = new InvBiDirectEfficiencyPoints()
                {
                    ID = Guid.NewGuid(),
                    EtaX = 0.100,
                    EtaY = 0.871
                };
                product.InvBiDirectEfficiencyPoints.Add(temp);

                temp = new InvBiDirectEfficiencyPoints()
                {
                    ID = Guid.NewGuid(),
                    EtaX = 0.200,
                    EtaY = 0.908
                };
                product.InvBiDirectEfficiencyPoints.Add(temp);

                temp = new InvBiDirectEfficiencyPoints()
                {
                    ID = Guid.NewGuid(),
                    EtaX = 0.300,
                    EtaY = 0.924
                };
                product.InvBiDirectEfficiencyPoints.Add(temp);

                temp = new InvBiDirectEfficiencyPoints()
                {
                    ID = Guid.NewGuid(),
                    EtaX = 0.500,
                    EtaY = 0.930
                };
                product.InvBiDirectEfficiencyPoints.Add(temp);

                temp = new InvBiDirectEfficiencyPoints()
                {
                    ID = Guid.NewGuid(),
                    EtaX = 0.750,
                    EtaY = 0.926
                };
                product.InvBiDirectEfficiencyPoints.Add(temp);

                temp = new InvBiDirectEfficiencyPoints()
                {
                    ID = Guid.NewGuid(),
                    EtaX = 1.000,
                    EtaY = 0.919
                };
                product.InvBiDirectEfficiencyPoints.Add(temp);
                // The product and its efficiency points are added to the context together, since
                // the points are attached through the collection.
                this.AddToProducts(product);

            return product;
        }

        /// <summary>
        /// Creates a new UtilityCompanies
        /// </summary>
        /// <param name="id">ID of the new Company</param>
        /// <returns>The new UtilityCompanies</returns>
        public UtilityCompany NewUtilityCompany(Guid id)
        {
                // The new record is tied to a fixed country ID and marked user defined.
                UtilityCompany temp = new UtilityCompany() 
                { 
                    ID = id ,
                    CountryID = new Guid("bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f"),
                    Name = "New utility company",
                    CreatedAt = DateTime.Now,
                    CreatedBy = Environment.UserName,
                    UpdatedAt = DateTime.Now,
                    IsUserDefined = true
                };

                this.UtilityCompanies.AddObject(temp);
                return temp;
        }

        /// <summary>
        /// Creates a new State
        /// </summary>
        /// <param name="id">ID of the new State</param>
        /// <returns>The new State</returns>
        public State NewState(Guid id)
        {
                State temp = new State() 
                { 
                    ID = id,
                    CountryID = new Guid("bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f"),
                    Name = "New state",
                    CreatedAt = DateTime.Now,
                    CreatedBy = Environment.UserName,
                    UpdatedAt = DateTime.Now,
                    IsUserDefined = true
                };

                this.States.AddObject(temp);
            
            return temp;
        }

        /// <summary>
        /// Create a new Battery dataset with template values
        /// </summary>
        /// <returns>New Battery dataset</returns>
        public Products_PVBattery NewProducts_PVBatteryFromTemplate(Guid id)
        {
                Products_PVBattery product = new Products_PVBattery() { ID = id };

                this.InitNewProduct(product, DBProductTypeInfo.PvBatterieId);

                // Points for battery capacity
                BatterieCapacityCurrentPoints temp = new BatterieCapacityCurrentPoints()
                    {
                        ID = Guid.NewGuid(),
                        Current = 0.1666666666,
                        Capacity = 10.45
                    };
                // Capacity points pair a current with a capacity; the current values are written
                // as fractions over ten, for example 5.0 / 10.0 gives 0.5.
                product.BatterieCapacityCurrentPoints.Add(temp);

                temp = new BatterieCapacityCurrentPoints()
                {
                    ID = Guid.NewGuid(),
                    Current = 5.0 / 10.0,
                    Capacity = 21.25
                };
                product.BatterieCapacityCurrentPoints.Add(temp);

                temp = new BatterieCapacityCurrentPoints()
                {
                    ID = Guid.NewGuid(),
                    Current = 10.0 / 10.0,
                    Capacity = 28.90
                };
                product.BatterieCapacityCurrentPoints.Add(temp);

                temp = new BatterieCapacityCurrentPoints()
                {
                    ID = Guid.NewGuid(),
                    Current = 50.0 / 10.0,
                    Capacity = 48.30
                };
                product.BatterieCapacityCurrentPoints.Add(temp);

                temp = new BatterieCapacityCurrentPoints()
                {
                    ID = Guid.NewGuid(),
                    Current = 100.0 / 10.0,
                    Capacity = 56.20
                };
                product.BatterieCapacityCurrentPoints.Add(temp);

                temp = new BatterieCapacityCurrentPoints()
                {
                    ID = Guid.NewGuid(),
                    Current = 1000.0 / 10.0,
                    Capacity = 72.90
                };
                product.BatterieCapacityCurrentPoints.Add(temp);

                temp = new BatterieCapacityCurrentPoints()
                {
                    ID = Guid.NewGuid(),
                    Current = 5000.0 / 10.0,
                    Capacity = 75.00
                };
                product.BatterieCapacityCurrentPoints.Add(temp);

                temp = new BatterieCapacityCurrentPoints()
                {
                    ID = Guid.NewGuid(),
                    Current = 10000.0 / 10.0,
                    Capacity = 75.00
                };
                product.BatterieCapacityCurrentPoints.Add(temp);

                // These lookups use FirstOrDefault, so a missing reference row leaves the property
                // null instead of failing.
                product.BatteryApplications = this.BatteryApplications.Where(f => f.ID.Equals(new Guid("2e8b7849-2e5c-450c-a06f-49d286b0c970"))).FirstOrDefault();
                product.BatteryConstructions = this.BatteryConstructions.Where(f => f.ID.Equals(new Guid("97cee3ba-8cc9-40f8-90b7-15e9a30188e1"))).FirstOrDefault();
                product.BatteryFenceConstructions = this.BatteryFenceConstructions.Where(f => f.ID.Equals(new Guid("3f38815c-d819-4e78-bf11-0fb58b02c5fd"))).FirstOrDefault();
                product.BatteryTypes = this.BatteryTypes.Where(f => f.ID.Equals(new Guid("32bbbdef-65db-447a-a73e-9487ebe6a3d7"))).FirstOrDefault();
                product.BatteryNorms = this.BatteryNorms.Where(f => f.ID.Equals(new Guid("8655cd94-3313-43d0-b1fe-7fda2e61f633"))).FirstOrDefault();

                // A value of -1 is the template's marker for values not set, here and for the
                // thermal coefficients below.
                product.RatedCapacity = -1.0;
                product.ChargeEfficiency = 0.93;
                product.DischargeEfficiency = 0.93;
                product.Selfdischarge = 0.03;
                product.RatedVoltage = 2;
                product.InternalResistance = 0.0096;
                product.Length = 0.272;
                product.Width = 0.205;
                product.Height = 0.385;
                product.Weight = 47.6;
                product.HeatCapacity = -1;
                product.EmissionCoefficient = -1;
                product.ConvectionCoefficient = -1;
                product.LifeCycles = 1200.0;
                product.NumberOfCellsSerie = 6.0;
                product.NumberOfCellsParallel = 2.0;

                this.AddToProducts(product);
           
            

            return product;
        }

        /// <summary>
        /// Returns a new PV module with all the data
        /// </summary>
        /// <returns>New PV module dataset</returns>
        public Products_PVModule NewPV_ModuleFromTemplate(Guid id)
        {
            Products_PVModule product = null;
            var temp = from p in this.Products.OfType<Products_PVModule>()
                       where p.ID.Equals(QuareTix.Common.DBQuareTixDefaults.PvModule)
                       select p;

                    // As with the inverter template, a missing default module falls back to an
                    // empty object, so its technical values remain at their type defaults.
                    if (temp.FirstOrDefault() != null)
                    {
                        product = DataContractSerialization<Products_PVModule>(temp.FirstOrDefault());
                    }
                    else
                    {
                        product = new Products_PVModule();
                    }

                    // Company and cell type use FirstOrDefault and may end up null if those rows
                    // are missing, whereas the product type lookup uses First and throws instead.
                    product.Company = this.CompanySet.Where(c => c.ID.Equals(DBProductTypeInfo.PvCompanyId)).FirstOrDefault();
                    product.ProductType = this.ProductTypeSet.Where(c => c.ID.Equals(DBProductTypeInfo.PvModuleId)).First();
                    product.PV_CellType = this.PV_CellTypeSet.Where(c => c.ID.Equals(QuareTix.Common.DBQuareTixDefaults.CellType)).FirstOrDefault();
                    product.ID = id;
                    product.IsUserDefined = true;
                    product.IsAvailable = true;
                    product.UpdatedAt = DateTime.Now;
                    product.CreatedAt = DateTime.Now;
                    product.CreatedBy = Environment.UserName;
                    product.UpdatedBy = Environment.UserName;
                    this.AddToProducts(product);
                
            
            return product;
        }

        /// <summary>
        /// Returns a new production tariff
        /// </summary>
        /// <returns>New production tariff</returns>
        public Tariff NewProductionTarif(Guid id)
        {
                Tariff ts = new Tariff();
                ts.ID = id;
                ts.Country = this.CountrySet.Where(c => c.ID.Equals(new Guid("bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f"))).FirstOrDefault();
                ts.State = this.States.Where(c => c.ID.Equals(new Guid("1d8d9203-722f-4713-8654-32b77d9859d8"))).FirstOrDefault();
                ts.CreatedAt = DateTime.Now;
                ts.UpdatedAt = DateTime.Now;
                ts.CreatedBy = "Max Sample";
                ts.UpdatedBy = "Max Sample";
                ts.IsUserDefined = true;
                ts.IsAvailable = true;
                ts.IsDemandTariff = false;
                ts.City = String.Empty;
                ts.PayoutDuration = 20;
                ts.ValidFrom = DateTime.Today;
                ts.Name = "vanoma";

                TariffConcept tC = new TariffConcept() { ID = Guid.NewGuid(), TariffUnit = "₵/kWh", Concept = (int)Concepts.PV };
                // Key and Range both set to 30 give the single range value its bounds for this
                // tariff concept.
                TariffRangeValue tRV = new TariffRangeValue() { ID = Guid.NewGuid(), Value = 1533, Key = 30, Range = 30 };
                tC.TariffRangeValues.Add(tRV);
                ts.TariffConcepts.Add(tC);
            

                this.Tariffs.AddObject(ts);
            
            return ts;
        }

        /// <summary>
        /// Returns a new demand tariff
        /// </summary>
        /// <returns>New demand tariff</returns>
        public Tariff NewDemandTarif(Guid id)
        {
                Tariff ts = new Tariff() { ID = id};
                ts.Name = "Newname";
                ts.Country = this.CountrySet.Where(c => c.ID.Equals(new Guid("bcc8db97-cb0d-42a7-ace3-28ac3fde3b7f"))).FirstOrDefault();
                ts.State = this.States.Where(c => c.ID.Equals(new Guid("8708874d-cd32-4677-8f57-06bd39ce7d06"))).FirstOrDefault();
                ts.InstallationType = String.Empty;
                ts.PayoutDuration = 0;
                ts.ValidFrom = DateTime.Now;
                ts.IsAvailable = true;
                ts.CreatedAt = DateTime.Now;
                ts.UpdatedAt = DateTime.Now;
                ts.IsDemandTariff = true;
                ts.CreatedBy = "Max Sample";
                ts.UpdatedBy = "Max Sample";
                ts.City = String.Empty;
                ts.TypeOfCustomer = DBConstants.ResidentialCustomer;
                ts.UtilityCompanyID = new Guid("4885a48b-f7de-4dc9-a83e-3164592e460c");
                // This template is marked as not user defined, unlike the production tariff, so it
                // is counted by the newest date queries.
                ts.IsUserDefined = false;
                ts.IsAvailable = true;

                TariffConcept tC = new TariffConcept() { ID = Guid.NewGuid(), TariffUnit = "₵/kWh", Concept = (int)Concepts.PV };
                TariffRangeValue tRV = new TariffRangeValue() { ID = Guid.NewGuid(), Value = 5.90, Key = 0, Range = 0 };
                // The concept is added to the tariff before its range value is linked; both end up
                // in the same graph added below.
                ts.TariffConcepts.Add(tC);
                tC.TariffRangeValues.Add(tRV);

                tC = new TariffConcept() { ID = Guid.NewGuid(), TariffUnit = "₵/kWh", Concept = (int)Concepts.BasicPrice };
                tRV = new TariffRangeValue() { ID = Guid.NewGuid(), Value = 0, Key = 0, Range = 0 };
                ts.TariffConcepts.Add(tC);
                tC.TariffRangeValues.Add(tRV);

                tC = new TariffConcept() { ID = Guid.NewGuid(), TariffUnit = "₵/kWh", Concept = (int)Concepts.PvAc };
                tRV = new TariffRangeValue() { ID = Guid.NewGuid(), Value = 0.2231, Key = 0, Range = 0 };
                ts.TariffConcepts.Add(tC);
                tC.TariffRangeValues.Add(tRV);

                this.Tariffs.AddObject(ts);
            
            return ts;
        }

        /// <summary>
        /// Create a new PV inverter dataset with template values
        /// </summary>
        /// <returns>New PV inverter dataset</returns>
        public Products_PVInvGridConn NewPV_InvGridConn(Guid id)
        {
            // Like NewPvModule this is not added to the context, so it is not saved unless the
            // caller adds it.
            Products_PVInvGridConn temp = new Products_PVInvGridConn()
            {
                ID = id,
                CreatedAt = DateTime.Now,
                CreatedBy = Environment.UserName,
                UpdatedAt = DateTime.Now,
                ProductType = this.ProductTypeSet.Where(p => p.ID.Equals(DBProductTypeInfo.InvGridConId)).First(),
                Company = this.CompanySet.Where(c => c.ID.Equals(DBProductTypeInfo.PvCompanyId)).First()
            };

            return temp;
        }

        /// <summary>
        /// Adds copies of the inverter data of the source to the clone
        /// </summary>
        /// <param name="source">Product which should be changed</param>
        /// <param name="clone">Serialized product</param>
        private void dataContractChange(Products_PVInvGridConn source, Products_PVInvGridConn clone)
        {
            // Child collections are loaded on demand; without this, ToArray would see only the
            // items already in memory and the clone could miss stored points.
            if (!source.InvMPP.IsLoaded)
            {
                source.InvMPP.Load();
            }
            // ToArray takes a snapshot so the collection being copied is not enumerated while the
            // context changes around it.
            foreach (var a in source.InvMPP.ToArray())
            {
                InvMPP tempx = DataContractSerialization<InvMPP>(a);
                // Clearing the key and issuing a new ID makes each copy a new row; AddObject then
                // registers it before it is linked to the clone.
                tempx.EntityKey = null;
                tempx.ID = Guid.NewGuid();
                this.InvMPPs.AddObject(tempx);
                clone.InvMPP.Add(tempx);
            }

            if (!source.InvEfficiencyPoints.IsLoaded)
            {
                source.InvEfficiencyPoints.Load();
            }
            foreach (var a in source.InvEfficiencyPoints.ToArray())
            {
                InvEfficiencyPoint tempx = DataContractSerialization<InvEfficiencyPoint>(a);
                tempx.ID = Guid.NewGuid();
                tempx.EntityKey = null;
                this.InvEfficiencyPointSet.AddObject(tempx);
                clone.InvEfficiencyPoints.Add(tempx);
            }
        }

        /// <summary>
        /// Adds new Generator data to one which is already saved
        /// </summary>
        /// <param name="source">Product which should be serialized</param>
        /// <param name="clone">Serialized product</param>
        private void dataContractChange(Products_Generator source, Products_Generator clone)
        {
            if (!source.GeneratorFuelConsumptions.IsLoaded)
            {
                source.GeneratorFuelConsumptions.Load();
            }
            foreach (var a in source.GeneratorFuelConsumptions.ToArray())
            {
                GeneratorFuelConsumptions tempx = DataContractSerialization<GeneratorFuelConsumptions>(a);
                tempx.EntityKey = null;
                tempx.ID = Guid.NewGuid();
                this.GeneratorFuelConsumptions.AddObject(tempx);
                clone.GeneratorFuelConsumptions.Add(tempx);
            }
        }

        /// <summary>
        /// Adds new Battery data to one which is already saved
        /// </summary>
        /// <param name="source">Product which should be serialized</param>
        /// <param name="clone">Serialized product</param>
        private void dataContractChange(Products_PVBattery source, Products_PVBattery clone)
        {
            if (!source.BatterieCapacityCurrentPoints.IsLoaded)
            {
                source.BatterieCapacityCurrentPoints.Load();
            }
            foreach (var a in source.BatterieCapacityCurrentPoints.ToArray())
            {
                BatterieCapacityCurrentPoints tempx = DataContractSerialization<BatterieCapacityCurrentPoints>(a);
                tempx.EntityKey = null;
                tempx.ID = Guid.NewGuid();
                this.BatterieCapacityCurrentPoints.AddObject(tempx);
                clone.BatterieCapacityCurrentPoints.Add(tempx);
            }
        }
        
        /// <summary>
        /// Returns a serialized representation of a product
        /// </summary>
        /// <typeparam name="T">Product which should be serialized</typeparam>
        /// <param name="source">Product which should be serialized</param>
        /// <returns>A deep clone of the serialized product</returns>
        public T CopyProduct<T>(T source) where T : Product
        {
            // The shared child collections (certificates, availability lists, localized names) are
            // copied first; the type checks below then add the children that exist only on
            // particular product types.
            T clone = dataContractSerialization<T>(source);
            // The checks compare exact types, so a subclass of one of these product types gets
            // only the shared children and not the type-specific ones.
            if (typeof(T) == typeof(Products_PVInvGridConn))
            {
                dataContractChange((Products_PVInvGridConn)(object)source, (Products_PVInvGridConn)(object)clone);
            }
            if (typeof(T) == typeof(Products_PVBattery))
            {
                dataContractChange((Products_PVBattery)(object)source, (Products_PVBattery)(object)clone);
            }
            if (typeof(T) == typeof(Products_Generator))
            {
                dataContractChange((Products_Generator)(object)source, (Products_Generator)(object)clone);
            }
           
            return clone;
        }

        /// <summary>
        /// Creates a new product of the given type from its template
        /// </summary>
        /// <typeparam name="T">Product</typeparam>
        /// <returns>The new product or null for an unsupported type</returns>
        public T NewProductFromTemplate<T>() where T : Product
        {
            // For any type not listed below the default, null, is returned.
            T product = default(T);
            Guid id = Guid.NewGuid();
            if (typeof(T) == typeof(Products_PVInvGridConn))
            {
                // Each check runs on the exact type, and the as cast yields null only if the
                // factory returns another type.
                product = (object)NewPV_InvGridConnFromTemplate(id) as T;
            }
            if (typeof(T) == typeof(Products_PVModule))
            {
                product = (object)NewPV_ModuleFromTemplate(id) as T;
            }
            if (typeof(T) == typeof(Products_PVBattery))
            {
                product = (object)NewProducts_PVBatteryFromTemplate(id) as T;
            }
            if (typeof(T) == typeof(Products_Generator))
            {
                product = (object)NewProducts_GeneratorFromTemplate(id) as T;
            }

            return product;
        }

        /// <summary>
        /// Adds new product data
        /// </summary>
        /// <typeparam name="T">Product</typeparam>
        /// <param name="source">Product which should be serialized</param>
        /// <returns>product dataset with added data</returns>
        private T dataContractSerialization<T>(T source) where T : Product
        {
            // All four collections are loaded before the clone is made so that the loops below
            // iterate the full stored sets rather than only what happened to be loaded already.
            source.ExclusiveAvailableProducts.Load();
            source.ProductCertificates.Load();
            source.NotAvailableProducts.Load();
            source.LocalizedProductNames.Load();
            
            T clone = DataContractSerialization<T>(source);

            foreach (var a in source.ProductCertificates.ToArray())
            {
                ProductCertificate tempx = DataContractSerialization<ProductCertificate>(a);
                // Each copied child gets a fresh ID so the clone's children do not collide with
                // the source's rows when saved.
                tempx.ID = Guid.NewGuid();
                clone.ProductCertificates.Add(tempx);
            }
            foreach (var a in source.ExclusiveAvailableProducts.ToArray())
            {
                ExclusiveAvailableProduct tempx = DataContractSerialization<ExclusiveAvailableProduct>(a);
                tempx.ID = Guid.NewGuid();
                clone.ExclusiveAvailableProducts.Add(tempx);
            }
            foreach (var a in source.LocalizedProductNames.ToArray())
            {
                LocalizedProductName tempx = DataContractSerialization<LocalizedProductName>(a);
                tempx.ID = Guid.NewGuid();
                clone.LocalizedProductNames.Add(tempx);
            }
            foreach (var a in source.NotAvailableProducts.ToArray())
            {
                NotAvailableProduct tempx = DataContractSerialization<NotAvailableProduct>(a);
                tempx.ID = Guid.NewGuid();
                clone.NotAvailableProducts.Add(tempx);
            }
            
            return clone;
        }

        /// <summary>
        /// Return a new dataset with spezified properties for a pv inverter
        /// </summary>
        /// <returns>New PV inverter dataset</returns>
        public Products_PVInvGridConn NewPV_InvGridConnFromTemplate(Guid id)
        {
            Products_PVInvGridConn product = null;
            var temp = from p in this.Products.OfType<Products_PVInvGridConn>()
                       where p.ID.Equals(QuareTix.Common.DBQuareTixDefaults.InvGridCon)
                       select p;

            // The template inverter is looked up by a fixed default ID; if it is absent an empty
            // inverter is used, which then gets only the identity, company and type fields set
            // below.
            if (temp.FirstOrDefault() != null)
            {
                // Both child collections of the template are loaded before serialization so the
                // loops below copy every stored MPP and efficiency point.
                temp.FirstOrDefault().InvMPP.Load();
                temp.FirstOrDefault().InvEfficiencyPoints.Load();
                product = DataContractSerialization<Products_PVInvGridConn>(temp.FirstOrDefault());

                foreach (var a in temp.FirstOrDefault().InvMPP.ToArray())
                {
                    InvMPP tempx = DataContractSerialization<InvMPP>(a);
                    // The copied children are unlinked from the template inverter before being
                    // attached to the new product, so they belong only to the new inverter.
                    tempx.Products_PVInvGridConns = null;
                    tempx.Products_PVInvGridConnsReference = null;
                    tempx.ID = Guid.NewGuid();
                    product.InvMPP.Add(tempx);
                }
                foreach (var a in temp.FirstOrDefault().InvEfficiencyPoints.ToArray())
                {
                    InvEfficiencyPoint tempx = DataContractSerialization<InvEfficiencyPoint>(a);
                    tempx.Products_PVInvGridConns = null;
                    tempx.Products_PVInvGridConnsReference = null;
                    tempx.ID = Guid.NewGuid();
                    product.InvEfficiencyPoints.Add(tempx);
                }
            }
            else
            {
                product = new Products_PVInvGridConn();
            }
            
            product.ID = id;
            product.IsUserDefined = true;
            product.IsAvailable = true;
            product.Company = this.CompanySet.Where(c => c.ID.Equals(DBProductTypeInfo.PvCompanyId)).First();
            product.ProductType = this.ProductTypeSet.Where(c => c.ID.Equals(DBProductTypeInfo.InvGridConId)).First();
            product.UpdatedAt = DateTime.Now;
            product.CreatedAt = DateTime.Now;
            product.CreatedBy = Environment.UserName;
            this.AddToProducts(product);
            
            return product;
        }

        /// <summary>
        /// Commits all changes and does a retry if something went wrong
        /// </summary>
        public void CommitAndRefreshChanges()
        {
            try
            {
                this.SaveChanges();
            }
            catch (OptimisticConcurrencyException ex)
            {
                // On a concurrency conflict the conflicting entities are refreshed with
                // ClientWins, which keeps the local values but takes the store's original values,
                // so the second save overwrites the stored row; a second conflict on that save is
                // not caught.
                this.Refresh(RefreshMode.ClientWins, ex.StateEntries.Select(entry => entry.Entity));

                this.SaveChanges();
            }
        }

        /// <summary>
        /// Commits all changes
        /// </summary>
        public void Commit()
        {
            this.SaveChanges();
        }

        /// <summary>
        /// Rolls back modifications of selected entries in the ocject context by refreshing them from the data store.
        /// </summary>
        public void RollbackChanges()
        {
            // Only modified, non-relationship entries are refreshed; added or deleted objects stay
            // in their current state.
            var selectedstateEntryObjects = this.ObjectStateManager.GetObjectStateEntries(System.Data.EntityState.Modified).Where(c => !c.IsRelationship && c.Entity != null).Select(c => c.Entity);
            // StoreWins replaces the local values with those in the database, discarding the
            // pending edits of those entities.
            this.Refresh(RefreshMode.StoreWins, selectedstateEntryObjects);
        }

        #region segregated implementation

        /// <summary>
        /// These explicit implementations give the interface the base save and delete behaviour,
        /// separate from the wrapper methods above.
        /// </summary>
        int IMainModuleContext.SaveChanges() => base.SaveChanges();

        void IMainModuleContext.DeleteObject(object entity) => this.DeleteObject(entity);

        #endregion

        #endregion
    }
}
