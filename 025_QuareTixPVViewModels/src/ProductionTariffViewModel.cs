/*
 * Describes a production tariff for a place and start date, built from three serializable tariff
 * parts for feed-in, generation and consumption. The parameterless constructor fills most
 * properties with a default dataset: fixed identifiers, a Canadian country, no state, a
 * twenty-year payout and a feed-in part with one range entry. The consumption and generation parts
 * start with empty range lists.
 */
namespace QuareTix.PV.ViewModels
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// IsReference = true keeps object identity when serialized, so one TariffVm referenced twice
    /// is written once; the empty Namespace leaves element names without a contract namespace.
    /// </summary>
    [System.Runtime.Serialization.DataContract(IsReference = true, Namespace="")]
    public class TariffVm
    {
         [System.Runtime.Serialization.DataMember]
         public Guid ProductionTariffConceptId { get; set; }

         [System.Runtime.Serialization.DataMember]
         public List<ProductionTariffRangeValues> RangeValues { get; set; }

         [System.Runtime.Serialization.DataMember]
         public ProductionTariffConcept TariffConcept { get; set; }

         [System.Runtime.Serialization.DataMember]
         public string TariffUnit { get; set; }

         [System.Runtime.Serialization.DataMember]
         public bool IsExpense { get; set; }
    }

    public class ProductionTariffViewModel : IDbItem
    {
        public string City { get; set; }
        public string CountryName { get; set; }
        public Guid CountryId { get; set; }
        public string CountryIso { get; set; }
        public Guid ID { get; set; }
        /// <summary>
        /// A public field rather than a property, left null by the constructor.
        /// </summary>
        public string ValidationError;
        public string InstallationType { get; set; }
        public bool IsAvailable { get; set; }
        public bool IsUserDefined { get; set; }
        public DateTime UpdatedAt { get; set; }
        public bool IsUserDefinedDataset { get; set; }
        /// <summary>
        /// Alias for CountryId: reading or writing either one touches the same value.
        /// </summary>
        public Guid ListableItemId { get { return this.CountryId; } set { this.CountryId = value; } }
        public string Name { get; set; }
        public int PayoutDuration { get; set; }
        public Guid StateID { get; set; }
        public string StateName { get; set; }
        public DateTime ValidFrom { get; set; }
        public bool Zoning { get; set; }
        public TariffVm FeedInTariff { get; set; }
        public TariffVm GenerationTariff { get; set; }
        public TariffVm ConsumptionTariff { get; set; }
        public bool IsReadOnly { get; set; }
       
        public ProductionTariffViewModel()
        {
            this.InstallationType = Resource.Strings.DefaultInstallationType;
            this.Name = Resource.Strings.DefaultTariffName;
            // The ids are parsed from fixed strings; the Guid constructor throws if a string is
            // not in a valid Guid format.
            this.ID = new Guid(DefaultTariffs.CANADA_TARIFF);
            this.CountryId = new Guid(DefaultTariffs.CANADA);
            this.CountryName = Resource.Names.COUNTRY_CANADA;
            this.CountryIso = DefaultTariffs.CANADA_ISO;
            this.City = String.Empty;
            this.StateID = new Guid(DefaultTariffs.NO_STATE);
            this.StateName = Resource.Names.STATE_NONE;
            this.PayoutDuration = 20;
            // Both stamps use local time at construction, so each new instance gets its own time.
            this.ValidFrom = DateTime.Now;
            this.Zoning = true;
            this.UpdatedAt = DateTime.Now;
            
            // Each part gets a fresh concept id from Guid.NewGuid, so two default instances never
            // share one; the single feed-in entry has Key 0.0, Range 100.0 and Value 0.1873.
            TariffVm TariffVM = new TariffVm()
                {
                    ProductionTariffConceptId = Guid.NewGuid(),
                    TariffConcept = ProductionTariffConcept.FeedIn,
                    TariffUnit = CurrencyUnit.Default,
                    RangeValues = new List<ProductionTariffRangeValues>() 
                    {
                        new ProductionTariffRangeValues() { Id = Guid.NewGuid(), Range = 100.0, Key = 0.0, Value = 0.1873 }
                    }
                };
            this.FeedInTariff = TariffVM;

            // Empty lists rather than null let code loop over or add ranges with no null check.
            this.ConsumptionTariff = new TariffVm()
                {
                    ProductionTariffConceptId = Guid.NewGuid(),
                    TariffConcept = ProductionTariffConcept.Consumption,
                    TariffUnit = CurrencyUnit.Default,
                    RangeValues = new List<ProductionTariffRangeValues>()
                };

            this.GenerationTariff = new TariffVm()
            {
                ProductionTariffConceptId = Guid.NewGuid(),
                TariffConcept = ProductionTariffConcept.Generation,
                TariffUnit = CurrencyUnit.Default,
                RangeValues = new List<ProductionTariffRangeValues>()
                };

            // IsUserDefined, IsReadOnly and each part's IsExpense are not set here and stay false.
            this.IsUserDefinedDataset = true;
            this.IsAvailable = true;
            
        }
     
    }
}
