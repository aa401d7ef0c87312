/*
 * UtilityCompany is an Entity Framework entity mapped to the UtilityCompany type of the
 * QuareTix.DB.PV3 model, holding scalar columns plus links to one Country and many Tariff rows.
 * Every scalar setter runs the same sequence: the partial OnXChanging hook, ReportPropertyChanging
 * so the change tracker records the old value, SetValidValue to check nullability,
 * ReportPropertyChanged, then the partial OnXChanged hook. The navigation properties keep no
 * fields of their own; each one asks the inherited RelationshipManager for the reference or
 * collection named by the relationship string and role.
 */
using System;
using System.ComponentModel;
using System.Data.Objects.DataClasses;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace QuareTix.PV.Contracts.Model
{
    /// <summary>
    /// No Metadata Documentation available.
    /// </summary>
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="UtilityCompany")]
    [Serializable()]
    [DataContractAttribute(IsReference=true, Namespace="")]
    public partial class UtilityCompany : EntityObject
    {
        #region Factory Method
    
        /// <summary>
        /// Create a new UtilityCompany object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="countryID">Initial value of the CountryID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="createdAt">Initial value of the CreatedAt property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static UtilityCompany CreateUtilityCompany(global::System.Guid id, global::System.Guid countryID, global::System.String name, global::System.DateTime createdAt, global::System.DateTime updatedAt)
        {
            // The object is built with the parameterless constructor and then filled through the
            // public setters, so the change hooks and reports run for each of the five values.
            // Only the columns marked IsNullable=false are set; CreatedBy, UpdatedBy, IsAvailable
            // and IsUserDefined stay null.
            UtilityCompany utilityCompany = new UtilityCompany();
            utilityCompany.ID = id;
            utilityCompany.CountryID = countryID;
            // Name goes through SetValidValue(value, false), so passing null here throws instead
            // of returning an entity.
            utilityCompany.Name = name;
            utilityCompany.CreatedAt = createdAt;
            utilityCompany.UpdatedAt = updatedAt;
            return utilityCompany;
        }

        #endregion

        #region Primitive Properties
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        [DataMemberAttribute()]
        public global::System.Guid ID
        {
            // NoInlining keeps each accessor as its own method call, and every accessor in this
            // class carries it.
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _ID;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                // ID is the entity key, and only this setter compares before writing. Assigning
                // the key it already holds does nothing, so no change is reported and no hook
                // runs.
                if (_ID != value)
                {
                    // The Changing hook gets the new value while _ID still holds the old one; the
                    // Changed hook runs after the field is written and both reports are made.
                    OnIDChanging(value);
                    ReportPropertyChanging("ID");
                    // For a Guid, SetValidValue has no null case to reject and returns the value
                    // it is given.
                    _ID = StructuralObject.SetValidValue(value);
                    ReportPropertyChanged("ID");
                    OnIDChanged();
                }
            }
        }
        /// <summary>
        /// Backing field for ID; code that writes it directly bypasses the change reports.
        /// </summary>
        private global::System.Guid _ID;
        /// <summary>
        /// These partial methods, like the pairs after each field below, are extension points; if
        /// no other part of this partial class implements them, the calls to them do nothing.
        /// </summary>
        partial void OnIDChanging(global::System.Guid value);
        partial void OnIDChanged();
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public global::System.Guid CountryID
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _CountryID;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                // Unlike ID, this setter has no equality check, so assigning the current value
                // still raises both hooks and both change reports; the same holds for every scalar
                // property below.
                OnCountryIDChanging(value);
                ReportPropertyChanging("CountryID");
                _CountryID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("CountryID");
                OnCountryIDChanged();
            }
        }
        private global::System.Guid _CountryID;
        partial void OnCountryIDChanging(global::System.Guid value);
        partial void OnCountryIDChanged();
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public global::System.String Name
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Name;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                OnNameChanging(value);
                ReportPropertyChanging("Name");
                // The false argument declares the column not nullable: a null Name throws a
                // ConstraintException, and the field keeps its old value.
                _Name = StructuralObject.SetValidValue(value, false);
                ReportPropertyChanged("Name");
                OnNameChanged();
            }
        }
        private global::System.String _Name;
        partial void OnNameChanging(global::System.String value);
        partial void OnNameChanged();
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.String CreatedBy
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _CreatedBy;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                OnCreatedByChanging(value);
                ReportPropertyChanging("CreatedBy");
                // The true argument lets CreatedBy be null, matching IsNullable=true on the
                // attribute; UpdatedBy below follows the same rule.
                _CreatedBy = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("CreatedBy");
                OnCreatedByChanged();
            }
        }
        private global::System.String _CreatedBy;
        partial void OnCreatedByChanging(global::System.String value);
        partial void OnCreatedByChanged();
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public global::System.DateTime CreatedAt
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _CreatedAt;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                OnCreatedAtChanging(value);
                ReportPropertyChanging("CreatedAt");
                // DateTime is a value type, so the check cannot fail here; the value is stored as
                // passed, with no conversion of time zone or precision.
                _CreatedAt = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("CreatedAt");
                OnCreatedAtChanged();
            }
        }
        private global::System.DateTime _CreatedAt;
        partial void OnCreatedAtChanging(global::System.DateTime value);
        partial void OnCreatedAtChanged();
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.String UpdatedBy
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _UpdatedBy;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                OnUpdatedByChanging(value);
                ReportPropertyChanging("UpdatedBy");
                _UpdatedBy = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("UpdatedBy");
                OnUpdatedByChanged();
            }
        }
        private global::System.String _UpdatedBy;
        partial void OnUpdatedByChanging(global::System.String value);
        partial void OnUpdatedByChanged();
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public global::System.DateTime UpdatedAt
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _UpdatedAt;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                OnUpdatedAtChanging(value);
                ReportPropertyChanging("UpdatedAt");
                _UpdatedAt = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("UpdatedAt");
                OnUpdatedAtChanged();
            }
        }
        private global::System.DateTime _UpdatedAt;
        partial void OnUpdatedAtChanging(global::System.DateTime value);
        partial void OnUpdatedAtChanged();
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Boolean> IsAvailable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _IsAvailable;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                OnIsAvailableChanging(value);
                ReportPropertyChanging("IsAvailable");
                // In the nullable Booleans, IsAvailable and IsUserDefined, null is a third state
                // next to true and false and is stored as given.
                _IsAvailable = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("IsAvailable");
                OnIsAvailableChanged();
            }
        }
        private Nullable<global::System.Boolean> _IsAvailable;
        partial void OnIsAvailableChanging(Nullable<global::System.Boolean> value);
        partial void OnIsAvailableChanged();
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Boolean> IsUserDefined
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _IsUserDefined;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                OnIsUserDefinedChanging(value);
                ReportPropertyChanging("IsUserDefined");
                _IsUserDefined = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("IsUserDefined");
                OnIsUserDefinedChanged();
            }
        }
        private Nullable<global::System.Boolean> _IsUserDefined;
        partial void OnIsUserDefinedChanging(Nullable<global::System.Boolean> value);
        partial void OnIsUserDefinedChanged();

        #endregion

        #region Navigation Properties
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_Countries_UtilityCompanies", "Country")]
        public Country Country
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Returns the Country at the other end of FK_Countries_UtilityCompanies, or null
                // when none is attached or loaded. The setter writes the same reference's Value,
                // so assigning null removes the link.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_Countries_UtilityCompanies", "Country").Value;
            }
            // The setter writes through the same EntityReference as the getter; the string names
            // of relationship and role must stay equal in all three Country accessors.
            [MethodImpl(MethodImplOptions.NoInlining)]
        	set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_Countries_UtilityCompanies", "Country").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<Country> CountryReference
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Gives the EntityReference object itself rather than its target, so callers can
                // call Load to fetch the Country or check IsLoaded.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_Countries_UtilityCompanies", "Country");
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
        	set
            {
                // A null assignment is ignored, so this property can only hand over an existing
                // reference, never clear one. A reference that is not null goes to
                // InitializeRelatedReference, which binds it to this entity, as a deserializer
                // does when it restores the DataMember.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Country>("QuareTix.DB.PV3.FK_Countries_UtilityCompanies", "Country", value);
                }
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_UtilityCompanies_Tariffs", "Tariff")]
        public EntityCollection<Tariff> Tariffs
        {
            // The Tariff rows of FK_UtilityCompanies_Tariffs come back as a live EntityCollection;
            // it holds only what has been loaded or added, so it may be empty even when the store
            // has tariffs for this company.
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Each get asks the RelationshipManager again, so adding or removing tariffs
                // through the returned collection changes this entity's relationships.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<Tariff>("QuareTix.DB.PV3.FK_UtilityCompanies_Tariffs", "Tariff");
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
        	set
            {
                // As with CountryReference, a null collection is ignored and a collection that is
                // not null is bound to this entity through InitializeRelatedCollection, not copied
                // item by item.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<Tariff>("QuareTix.DB.PV3.FK_UtilityCompanies_Tariffs", "Tariff", value);
                }
            }
        }

        #endregion
    }
}
