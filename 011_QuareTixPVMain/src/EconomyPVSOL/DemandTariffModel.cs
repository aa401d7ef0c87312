/*
 * Holds one serializable tariff record: base, energy and demand charges with their concepts and
 * units, plus the country, state, city, utility company and customer type the tariff applies to.
 * The constructor fills in a complete residential preset, so a new instance is usable without
 * further setup. FullName, Zoning and NeedToSelectTariff carry no DataMember attribute, so they
 * are left out of serialized data.
 */
using System;
using System.Runtime.Serialization;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.EconomyPVSOL
{
    /// <summary>
    /// With IsReference set, an instance that appears more than once in a serialized object graph
    /// is written once and then referenced, so shared instances keep their identity. The empty
    /// namespace leaves element names unqualified.
    /// </summary>
    [DataContract(IsReference = true, Namespace = "")]
    public class DemandTariffModel
    {
        public DemandTariffModel()
        {
            Zoning = true;
            // Each instance gets a fresh Guid, so two default-built instances never share an ID.
            ID = Guid.NewGuid();
            CountryId = new Guid("88ea88fb-42fb-47fe-a1ff-1dc6e9988472");
            CountryName = "Germany";
            CountryIso = "DE";
            City_1 = "Mainz";
            StateId = new Guid("0bcc5178-777c-43d2-be54-c30be972a2ca");
            Name = "E.ON (Germany) Litera 1 GRZ Zoned";
            TypeOfCostumer = TypeOfCostumer.Residential;
            StateName = "Rheinland-Pfalz";
            UtilityCompanyId = new Guid("51182f05-ecc6-465f-8bec-f7791140b4a5");
            UtilityCompanyName = "E.ON Mitte AG (GER)";
            ValidFrom = new DateTime(2011, 1, 1);
            // The unit is set only for the base charge; EnergyTariffUnit and DemandTariffUnit stay
            // null.
            BaseTariff = 6.1;
            EnergyTariff = 0.21;
            DemandTariff = 0;
            BaseTariffUnit = "€/month";
            NeedToSelectTariff = false;
        }
        [DataMember]
        public double BaseTariff { get; set; }
        [DataMember]
        public TariffConcept BaseTariffConcept { get; set; }
        [DataMember]
        public string BaseTariffUnit { get; set; }
        [DataMember]
        public string City_1 { get; set; }
        [DataMember]
        public Guid CountryId { get; set; }
        [DataMember]
        public string CountryIso { get; set; }
        [DataMember]
        public string CountryName { get; set; }
        [DataMember]
        public double DemandTariff { get; set; }
        [DataMember]
        public TariffConcept DemandTariffConcept { get; set; }
        [DataMember]
        public string DemandTariffUnit { get; set; }
        [DataMember]
        public double EnergyTariff { get; set; }
        [DataMember]
        public TariffConcept EnergyTariffConcept { get; set; }
        [DataMember]
        public string EnergyTariffUnit { get; set; }

        /// <summary>
        /// Computed on each read and not serialized; for example, Name "A" with UtilityCompanyName
        /// "B" gives "A: B".
        /// </summary>
        public string FullName => Name + ": " + UtilityCompanyName;
        [DataMember]
        public Guid ID { get; set; }
        [DataMember]
        public string Name { get; set; }
        [DataMember]
        public Guid StateId { get; set; }
        [DataMember]
        public string StateName { get; set; }
        [DataMember]
        public TypeOfCostumer TypeOfCostumer { get; set; }
        [DataMember]
        public Guid UtilityCompanyId { get; set; }
        [DataMember]
        public string UtilityCompanyName { get; set; }
        [DataMember]
        public DateTime ValidFrom { get; set; }
        public bool Zoning;
        public bool NeedToSelectTariff { get; set; }
    }
}
