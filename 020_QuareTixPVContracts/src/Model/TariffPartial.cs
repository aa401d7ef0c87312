/*
 * Defines the Tariff entity for an Entity Framework object model, carrying the tariff's scalar
 * columns and its links to a country, a state, a utility company and a set of tariff concepts.
 * Each scalar property writes its private field between ReportPropertyChanging and
 * ReportPropertyChanged, so the EntityObject base and any attached context see the assignment. The
 * four navigation properties keep no state of their own; they go through the entity's
 * RelationshipManager, and each single-valued link is exposed both as the related object and as
 * its EntityReference. CreateTariff fills the five non-nullable scalars and leaves everything else
 * null. DataContract with IsReference = true keeps object identity when serialized, while the
 * navigation properties are excluded from XML and SOAP serialization.
 */
using System;
using System.ComponentModel;
using System.Runtime.Serialization;
using System.Data.Objects.DataClasses;
using System.Xml.Serialization;

namespace QuareTix.PV.Contracts.Model
{
    [Serializable]
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV3", Name = "Tariff")]
    [DataContract(IsReference = true, Namespace = "")]
    public partial class Tariff : EntityObject, ITariff
    {
        /// <summary>
        /// Backing fields for the scalar properties; assign them only through the setters, because
        /// a direct write skips the change reports and the change tracker would not record the
        /// modification.
        /// </summary>
        private Guid _id;
        private Guid _countryID;
        /// <summary>
        /// Nullable&lt;T&gt; fields mirror columns whose EdmScalarProperty has IsNullable = true;
        /// null means the column holds no value.
        /// </summary>
        private Nullable<Guid> _stateID;
        private string _installationType;
        private string _city;
        private Nullable<int> _payoutDuration;
        private Nullable<DateTime> _validFrom;
        private Nullable<bool> _zoning;
        private string _createdBy;
        private DateTime _createdAt;
        private string _updatedBy;
        private DateTime _updatedAt;
        private Nullable<bool> _isAvailable;
        private Nullable<bool> _isUserDefined;
        private Nullable<Guid> _utilityCompanyID;
        /// <summary>
        /// Plain int, so a new Tariff has 0 here until TypeOfCustomer is assigned.
        /// </summary>
        private int _typeOfCustomer;
        private string _name;
        private Nullable<bool> _isDemandTariff;

        /// <summary>
        /// Takes exactly the five scalars marked IsNullable = false and sets them through the
        /// properties, so the change reports fire; every other scalar and every relationship stays
        /// null. For example, CreateTariff(g, c, t, t, 2) gives ID g, CountryID c, both timestamps
        /// t, TypeOfCustomer 2 and StateID null.
        /// </summary>
        public static Tariff CreateTariff(Guid id, Guid countryID, DateTime createdAt, DateTime updatedAt, int typeOfCustomer)
        {
            Tariff tariff = new Tariff();
            tariff.ID = id;
            tariff.CountryID = countryID;
            tariff.CreatedAt = createdAt;
            tariff.UpdatedAt = updatedAt;
            tariff.TypeOfCustomer = typeOfCustomer;
            return tariff;
        }

        /// <summary>
        /// Entity key; EntityKeyProperty = true makes this the value the context uses to tell
        /// Tariff instances apart.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember]
        public Guid ID
        {
            get { return _id; }
            set
            {
                // Unlike every other setter here, the key setter reports only when the value
                // differs, so reassigning the current key raises no change notifications.
                if (_id != value)
                {
                    // Changing must come before the field write and Changed after it, so listeners
                    // can see the old value on the first call and the new one on the second.
                    ReportPropertyChanging("ID");
                    _id = StructuralObject.SetValidValue(value);
                    ReportPropertyChanged("ID");
                }
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        [DataMember]
        public Guid CountryID
        {
            get { return _countryID; }
            set
            {
                // From here on the setters report on every assignment, even when the same value is
                // assigned again.
                ReportPropertyChanging("CountryID");
                _countryID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("CountryID");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public Nullable<Guid> StateID
        {
            get { return _stateID; }
            set
            {
                ReportPropertyChanging("StateID");
                _stateID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("StateID");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public string InstallationType
        {
            get { return _installationType; }
            set
            {
                ReportPropertyChanging("InstallationType");
                // The true argument lets SetValidValue accept null, matching IsNullable = true;
                // passing false would make a null string fail validation.
                _installationType = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("InstallationType");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public string City
        {
            get { return _city; }
            set
            {
                ReportPropertyChanging("City");
                _city = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("City");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public Nullable<int> PayoutDuration
        {
            get { return _payoutDuration; }
            set
            {
                ReportPropertyChanging("PayoutDuration");
                _payoutDuration = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("PayoutDuration");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public Nullable<DateTime> ValidFrom
        {
            get { return _validFrom; }
            set
            {
                ReportPropertyChanging("ValidFrom");
                _validFrom = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ValidFrom");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public Nullable<bool> Zoning
        {
            get { return _zoning; }
            set
            {
                ReportPropertyChanging("Zoning");
                _zoning = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Zoning");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public string CreatedBy
        {
            get { return _createdBy; }
            set
            {
                ReportPropertyChanging("CreatedBy");
                _createdBy = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("CreatedBy");
            }
        }

        /// <summary>
        /// Non-nullable DateTime, so an unset value is DateTime.MinValue rather than null;
        /// CreateTariff sets both this and UpdatedAt.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        [DataMember]
        public DateTime CreatedAt
        {
            get { return _createdAt; }
            set
            {
                ReportPropertyChanging("CreatedAt");
                _createdAt = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("CreatedAt");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public string UpdatedBy
        {
            get { return _updatedBy; }
            set
            {
                ReportPropertyChanging("UpdatedBy");
                _updatedBy = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("UpdatedBy");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        [DataMember]
        public DateTime UpdatedAt
        {
            get { return _updatedAt; }
            set
            {
                ReportPropertyChanging("UpdatedAt");
                _updatedAt = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("UpdatedAt");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public Nullable<bool> IsAvailable
        {
            get { return _isAvailable; }
            set
            {
                ReportPropertyChanging("IsAvailable");
                _isAvailable = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("IsAvailable");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public Nullable<bool> IsUserDefined
        {
            get { return _isUserDefined; }
            set
            {
                ReportPropertyChanging("IsUserDefined");
                _isUserDefined = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("IsUserDefined");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public Nullable<Guid> UtilityCompanyID
        {
            get { return _utilityCompanyID; }
            set
            {
                ReportPropertyChanging("UtilityCompanyID");
                _utilityCompanyID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("UtilityCompanyID");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        [DataMember]
        public int TypeOfCustomer
        {
            get { return _typeOfCustomer; }
            set
            {
                ReportPropertyChanging("TypeOfCustomer");
                _typeOfCustomer = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("TypeOfCustomer");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public string Name
        {
            get { return _name; }
            set
            {
                ReportPropertyChanging("Name");
                _name = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("Name");
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public Nullable<bool> IsDemandTariff
        {
            get { return _isDemandTariff; }
            set
            {
                ReportPropertyChanging("IsDemandTariff");
                _isDemandTariff = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("IsDemandTariff");
            }
        }

        /// <summary>
        /// Navigation to the owning Country over FK_Countries_Tariffs; it reads and writes Value on
        /// the same EntityReference that CountryReference returns, so the two properties always
        /// agree.
        /// </summary>
        [DataMember]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_Countries_Tariffs", "Country")]
        [XmlIgnore]
        [SoapIgnore]
        public Country Country
        {
            get
            {
                // The first string is the model namespace plus the association name from the
                // attribute above, and "Country" is the target role; both must match the model
                // exactly or the relationship manager cannot resolve the association.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_Countries_Tariffs", "Country").Value;
            }
            // Writing Value replaces the related Country on the existing reference; writing null
            // removes the link.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_Countries_Tariffs", "Country").Value = value;
            }
        }

        /// <summary>
        /// Returns the reference object itself, for loading or inspecting the link without touching
        /// Country; Browsable(false) hides it from designers while DataMember keeps it in
        /// data-contract serialization.
        /// </summary>
        [Browsable(false)]
        [DataMember]
        public EntityReference<Country> CountryReference
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_Countries_Tariffs", "Country");
            }
            set
            {
                // A null assignment is ignored and the current reference kept; a non-null one goes
                // to InitializeRelatedReference, which attaches a reference obtained elsewhere,
                // such as from deserialization, to this entity.
                if (value != null)
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Country>("QuareTix.DB.PV3.FK_Countries_Tariffs", "Country", value);
                }
            }
        }

        /// <summary>
        /// Many-side navigation over FK_Tariffs_TariffConcepts; the getter returns the collection
        /// held by the relationship manager, so adding or removing items changes this tariff's
        /// relationship.
        /// </summary>
        [SoapIgnore]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_Tariffs_TariffConcepts", "TariffConcept")]
        [XmlIgnore]
        [DataMember]
        public EntityCollection<TariffConcept> TariffConcepts
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<TariffConcept>("QuareTix.DB.PV3.FK_Tariffs_TariffConcepts", "TariffConcept");
            }
            set
            {
                // As with the single references, null is ignored and a non-null collection is
                // handed to InitializeRelatedCollection.
                if (value != null)
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<TariffConcept>("QuareTix.DB.PV3.FK_Tariffs_TariffConcepts", "TariffConcept", value);
                }
            }
        }

        /// <summary>
        /// Same pattern as Country, over FK_States_Tariffs with role "State"; State and
        /// StateReference share one EntityReference.
        /// </summary>
        [DataMember]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_States_Tariffs", "State")]
        [XmlIgnore]
        [SoapIgnore]
        public State State
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<State>("QuareTix.DB.PV3.FK_States_Tariffs", "State").Value;
            }
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<State>("QuareTix.DB.PV3.FK_States_Tariffs", "State").Value = value;
            }
        }

        [Browsable(false)]
        [DataMember]
        public EntityReference<State> StateReference
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<State>("QuareTix.DB.PV3.FK_States_Tariffs", "State");
            }
            set
            {
                // Null is ignored here too, leaving the existing State reference in place.
                if (value != null)
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<State>("QuareTix.DB.PV3.FK_States_Tariffs", "State", value);
                }
            }
        }

        /// <summary>
        /// Link to the UtilityCompany over FK_UtilityCompanies_Tariffs; the association and role
        /// strings in the getter, the setter and UtilityCompanyReference must stay identical to
        /// those in the attribute.
        /// </summary>
        [DataMember]
        [SoapIgnore]
        [XmlIgnore]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_UtilityCompanies_Tariffs", "UtilityCompany")]
        public UtilityCompany UtilityCompany
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<UtilityCompany>("QuareTix.DB.PV3.FK_UtilityCompanies_Tariffs", "UtilityCompany").Value;
            }
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<UtilityCompany>("QuareTix.DB.PV3.FK_UtilityCompanies_Tariffs", "UtilityCompany").Value = value;
            }
        }

        [DataMember]
        [Browsable(false)]
        public EntityReference<UtilityCompany> UtilityCompanyReference
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<UtilityCompany>("QuareTix.DB.PV3.FK_UtilityCompanies_Tariffs", "UtilityCompany");
            }
            set
            {
                // A null assignment leaves the existing UtilityCompany reference untouched; only a
                // non-null reference is initialized.
                if (value != null)
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<UtilityCompany>("QuareTix.DB.PV3.FK_UtilityCompanies_Tariffs", "UtilityCompany", value);
                }
            }
        }
    }
}
