/*
 * Defines the Entity Framework entity for one row of a TariffConcept's range values, tracked by
 * the object context and serializable as a WCF data contract. It carries a GUID key, a nullable
 * ConceptID that links it to its TariffConcept, and three nullable doubles named Range, Key and
 * Value. Scalar setters report each change to the tracker, and the TariffConcept navigation reads
 * and writes through the RelationshipManager using the association name declared in
 * TariffConcept.cs. That association is the many side of FK_TariffConcepts_TariffRangeValues,
 * which is the same relationship TariffConcept.TariffRangeValues exposes from the other end.
 */
using System;
using System.Data.Objects.DataClasses;
using System.ComponentModel;
using System.Xml.Serialization;
using System.Runtime.Serialization;

namespace QuareTix.PV.Contracts.Model
{
    /// <summary>
    /// No Metadata Documentation available.
    /// </summary>
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="TariffRangeValue")]
    [Serializable()]
    [DataContractAttribute(IsReference=true, Namespace="")]
    public class TariffRangeValue : EntityObject
    {
        #region Factory Method
    
        /// <summary>
        /// Create a new TariffRangeValue object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        public static TariffRangeValue CreateTariffRangeValue(global::System.Guid id)
        {
            // Only the key is required, so ConceptID, Range, Key and Value start as null and the
            // row is linked to no concept until one is assigned.
            TariffRangeValue tariffRangeValue = new TariffRangeValue();
            tariffRangeValue.ID = id;
            return tariffRangeValue;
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
            get
            {
                return _ID;
            }
            set
            {
                // The equality guard means re-assigning the current GUID raises no change
                // notification, as in TariffConcept.ID.
                if (_ID != value)
                {
                    ReportPropertyChanging("ID");
                    _ID = StructuralObject.SetValidValue(value);
                    ReportPropertyChanged("ID");
                }
            }
        }
        private global::System.Guid _ID;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Guid> ConceptID
        {
            get
            {
                return _ConceptID;
            }
            // ConceptID is the scalar foreign key for the link to TariffConcept; no equality check
            // is made, so the same value still raises both notifications.
            set
            {
                ReportPropertyChanging("ConceptID");
                _ConceptID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ConceptID");
            }
        }
        private Nullable<global::System.Guid> _ConceptID;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Double> Range
        {
            get
            {
                return _Range;
            }
            // Range, Key and Value all accept null and any double; nothing here checks ordering or
            // bounds between them.
            set
            {
                ReportPropertyChanging("Range");
                _Range = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Range");
            }
        }
        private Nullable<global::System.Double> _Range;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Double> Key
        {
            get
            {
                return _Key;
            }
            set
            {
                ReportPropertyChanging("Key");
                _Key = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Key");
            }
        }
        private Nullable<global::System.Double> _Key;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Double> Value
        {
            get
            {
                return _Value;
            }
            set
            {
                ReportPropertyChanging("Value");
                _Value = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Value");
            }
        }
        private Nullable<global::System.Double> _Value;

        #endregion

        #region Navigation Properties
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnoreAttribute()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_TariffConcepts_TariffRangeValues", "TariffConcept")]
        public TariffConcept TariffConcept
        {
            get
            {
                // Returns the TariffConcept at the other end of the association, or null when none
                // is attached or loaded; the association and role strings must match the
                // declaration exactly.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<TariffConcept>("QuareTix.DB.PV3.FK_TariffConcepts_TariffRangeValues", "TariffConcept").Value;
            }
            // Setting the reference's Value attaches this row to the given concept or, with null,
            // detaches it, and the context keeps ConceptID in step.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<TariffConcept>("QuareTix.DB.PV3.FK_TariffConcepts_TariffRangeValues", "TariffConcept").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<TariffConcept> TariffConceptReference
        {
            get
            {
                // Gives the EntityReference itself, used to load the concept explicitly or to
                // inspect the link without reading Value.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<TariffConcept>("QuareTix.DB.PV3.FK_TariffConcepts_TariffRangeValues", "TariffConcept");
            }
            set
            {
                // A null assignment is ignored and the current reference stays; otherwise
                // InitializeRelatedReference installs the given reference, as when a serialized
                // entity is rebuilt.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<TariffConcept>("QuareTix.DB.PV3.FK_TariffConcepts_TariffRangeValues", "TariffConcept", value);
                }
            }
        }

        #endregion
    }
}
