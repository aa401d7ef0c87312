using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;

namespace QuareTix.PV.ViewModels
{
    public class DbDemandTarifEditViewModel : IDbItem
    {
        /// <summary>
        /// Fills every field with placeholder values so that a new tariff opens in the editor
        /// complete. The identifiers are fixed, so every instance built here starts with the same
        /// ID, country, state and utility company until the caller replaces them.
        /// </summary>
        public DbDemandTarifEditViewModel()
        {
            // Starts empty rather than null so that bindings and lookups on the utility company
            // list work before any companies are loaded.
            UtilityCompanyDict = new Dictionary<Guid, string>();

            ID = new Guid("cb3a81e8-bf59-4b9f-9df5-9056edc6ccfc");

            CountryId       = new Guid("ec3a81e8-bf59-4b9f-9df5-9066edc6ccfc");
            CountryName     = "Deutschland";
            CountryIso      = "DE";

            City_1          = "Stadt";

            StateId         = new Guid("cc3a81e8-bf59-4b9f-9df5-9056edc6ccfb");
            Name            = "Name der Tarifdatei";

            TypeOfCostumer  = TypeOfCostumer.Residential;
            StateName       = "Bundesland";

            UtilityCompanyId    = new Guid("cd3a81e8-bf59-4b9f-9df5-9056edc6ccec");
            UtilityCompanyName  = "Versorgungsunternehmen";
     
            IsUserDefined   = false;
            IsReadOnly      = false;
            // The default prices work out to 6.1 per month as the base price, 0.21 €/kWh for
            // energy and no demand charge; a year of 3000 kWh then comes to 12 × 6.1 + 3000 × 0.21
            // = 73.2 + 630 = 703.2 €.
            BaseTariff      = 6.1;
            BaseTariffUnit  = Resource.RS_Monat;
            EnergyTariff    = 0.21;
            EnergyTariffUnit = "€/kWh";

            DemandTariff = 0;
            DemandTariffUnit = "€/kW";

            IsAvailable     = true;
            // IsUserDefined and IsReadOnly were already set above; these later assignments are the
            // ones that hold, so a new tariff starts as user-defined and editable.
            IsUserDefined   = true;
            IsReadOnly      = false;
            // Both dates take the local time of creation, so a new tariff counts as valid from the
            // moment it is built.
            UpdatedAt       = DateTime.Now;
            ValidFrom       = DateTime.Now;
        }

        /// <summary>
        /// Grundpreis
        /// </summary>
        public double BaseTariff
        {
            get;
            set;
        }

        /// <summary>
        /// Einheit des Grundpreises
        /// </summary>
        public string BaseTariffUnit
        {
            get;
            set;
        }

        /// <summary>
        /// Name des Extraktionsorts
        /// </summary>
        public string City_1
        {
            get;
            set;
        }

        /// <summary>
        /// Ländername
        /// </summary>
        public string CountryName
        {
            get;
            set;
        }


        /// <summary>
        /// GUID des Landes
        /// table [Lookup.Country]
        /// </summary>
        public Guid CountryId
        {
            get;
            set;
        }

        /// <summary>
        /// ISO-Code des Landes (2 Ziffern)
        /// </summary>
        public string CountryIso
        {
            get;
            set;
        }

        /// <summary>
        /// Leistungspreis
        /// </summary>
        public double DemandTariff
        {
            get;
            set;
        }

        /// <summary>
        /// Einheit des Leistungspreises
        /// </summary>
        public string DemandTariffUnit
        {
            get;
            set;
        }

        /// <summary>
        /// Arbeitspreis
        /// </summary>
        public double EnergyTariff
        {
            get;
            set;
        }

        /// <summary>
        /// Einheit des Arbeitspreises
        /// </summary>
        public string EnergyTariffUnit
        {
            get;
            set;
        }

        /// <summary>
        /// GUID des Tarifes
        /// </summary>
        public Guid ID
        {
            get;
            set;
        }

        /// <summary>
        /// Tarif verfügbar
        /// </summary>
        public bool IsAvailable
        {
            set;
            get;
        }

        /// <summary>
        /// Tarif ist anwendungterdefiniert [ERM].ModuleType
        /// </summary>
        public bool IsUserDefined
        {
            set;
            get;
        }

        /// <summary>
        /// DateTime, wann dieselben zulätzt geändert wurden
        /// </summary>
        public DateTime UpdatedAt
        {
            set;
            get;
        }

        /// <summary>
        /// Indiactor, wenn Gruppe schreibgeschützt ist
        /// </summary>
        public bool IsReadOnly
        {
            get;
            set;
        }

        /// <summary>
        /// Bezeichnung des Tarifes
        /// </summary>
        public string Name
        {
            set;
            get;
        }


        /// <summary>
        /// Guid ID des Kanons
        /// </summary>
        public Guid StateId
        {
            set;
            get;
        }

        /// <summary>
        /// Kantonname
        /// </summary>
        public string StateName
        {
            set;
            get;
        }

        /// <summary>
        /// DateTime ab wann Tarif gültig ist
        /// </summary>
        public DateTime ValidFrom
        {
            get;
            set;
        }

        /// <summary>
        /// Tarif für Geschäfts- oder Privatkunden
        /// </summary>
        public TypeOfCostumer TypeOfCostumer
        {
            get;
            set;
        }

        /// <summary>
        /// Dictionary mit Versorgungsnternehmen
        /// key: Guid der Versorgungsunternehmens
        /// value: Name des Versorgungsunternehmens
        /// </summary>
        public Dictionary<Guid, string> UtilityCompanyDict
        {
            get;
            set;
        }

        /// <summary>
        /// Kommmando des OK-Buttons
        /// </summary>
        public ICommand OnOK {
            get;
            set;
        }

        /// <summary>
        /// Kommando des Aufruf-Buttons der Tabelle der Versorgungsunternehmen
        /// </summary>
        public ICommand OnEditUtilityCompany
        {
            get;
            set;
        }

        /// <summary>
        /// Unterscheidung in Geschäfts und Private Kunden als Text
        /// </summary>
        public string TypeOfCostumerToString
        {
            // Computed on every read from TypeOfCostumer and not stored. Any value other than
            // Commercial or Residential gives an empty string, so a new enum member shows blank
            // until a case is added for it.
            get
            {
                switch (this.TypeOfCostumer)
                {
                    case TypeOfCostumer.Commercial:
                        return Resource.RS_Gewerbe;

                    case TypeOfCostumer.Residential:
                        return Resource.RS_Privat;

                    default:
                        return string.Empty;
                }
            }
        }

        /// <summary>
        /// Guid des Versorgungsunternehmens
        /// </summary>
        public Guid UtilityCompanyId
        {
            get;
            set;
        }

        /// <summary>
        /// Name des Versorgungsunternehmens
        /// </summary>
        public string UtilityCompanyName
        {
            set;
            get;
        }

        /// <summary>
        /// Setzt die Auswahl des Kantons zurück
        /// </summary>
        public void ReloadStateList(int country)
        {
            // Clearing the state to Guid.Empty leaves StateName unchanged, so the name can still
            // show a state that is no longer selected until it is set again.
            this.StateId    = Guid.Empty;
            return;
        }


        #region IDbItem Member

        /// <summary>
        /// The list-facing identifier is the country, not the tariff: reading or writing
        /// ListableItemId reads or writes CountryId, so items sharing a country share this value,
        /// and setting it moves the tariff to another country.
        /// </summary>
        public Guid ListableItemId
        {
            get
            {
                return this.CountryId;
            }
            set
            {
                this.CountryId = value;
            }
        }

        #endregion
    }

    /// <summary>
    /// One selectable row of the quick picker. Depending on the list it appears in, the first pair
    /// holds either a company or a country and the second pair either a product or a tariff.
    /// </summary>
    public class DbFastDataset2ViewModel
    {
        public DbFastDataset2ViewModel() { }
        public Guid CompanyOrCountryId { get; set; }
        public string CompanyOrCountryName { get; set; }
        public Guid ProductOrTariffId { get; set; }
        public string ProductOrTariffName { get; set; }
        public Guid ProductTypeId { get; set; }
        public bool IsSelected { get; set; }
        public bool Discontinued { get; set; }
    }
}
