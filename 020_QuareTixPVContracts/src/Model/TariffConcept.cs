/*
 * Defines an Entity Framework entity that the object context can track and that WCF can serialize
 * as a data contract. It holds a GUID key, a GUID link to its Tariff, an integer Concept, an
 * optional unit string and an optional expense flag. Each mapped setter wraps the store in
 * ReportPropertyChanging and ReportPropertyChanged so change tracking records the edit. The
 * navigation properties read and write through the RelationshipManager, using the association
 * names declared in the assembly-level EdmRelationship attributes: one Tariff to many
 * TariffConcepts, and one TariffConcept to many TariffRangeValues. Their trailing true marks both
 * as foreign-key associations, so TariffID carries the link to the Tariff. IsExpense_ is not
 * mapped and gives callers a plain bool view of the nullable flag.
 */
using System;
using System.Data.Objects.DataClasses;
using System.ComponentModel;
using System.Xml.Serialization;
using System.Runtime.Serialization;

[assembly: EdmRelationship("QuareTix.DB.PV3", "FK_Tariffs_TariffConcepts", "Tariff", System.Data.Metadata.Edm.RelationshipMultiplicity.One, typeof(QuareTix.PV.Contracts.Model.Tariff), "TariffConcept", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, typeof(QuareTix.PV.Contracts.Model.TariffConcept), true)]
[assembly: EdmRelationship("QuareTix.DB.PV3", "FK_TariffConcepts_TariffRangeValues", "TariffConcept", System.Data.Metadata.Edm.RelationshipMultiplicity.One, typeof(QuareTix.PV.Contracts.Model.TariffConcept), "TariffRangeValue", System.Data.Metadata.Edm.RelationshipMultiplicity.Many, typeof(QuareTix.PV.Contracts.Model.TariffRangeValue), true)]

namespace QuareTix.PV.Contracts.Model
{
    /// <summary>
    /// No Metadata Documentation available.
    /// </summary>
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="TariffConcept")]
    [Serializable()]
    [DataContractAttribute(IsReference=true, Namespace="")]
    public class TariffConcept : EntityObject
    {
        #region Factory Method
    
        /// <summary>
        /// Create a new TariffConcept object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="tariffID">Initial value of the TariffID property.</param>
        /// <param name="concept">Initial value of the Concept property.</param>
        public static TariffConcept CreateTariffConcept(global::System.Guid id, global::System.Guid tariffID, global::System.Int32 concept)
        {
            // The factory sets only the three non-nullable scalars, so TariffUnit and IsExpense
            // stay null and no relationship is attached until the caller adds one.
            TariffConcept tariffConcept = new TariffConcept();
            tariffConcept.ID = id;
            tariffConcept.TariffID = tariffID;
            tariffConcept.Concept = concept;
            return tariffConcept;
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
            // The setter reports a change only when the key actually differs, so assigning the
            // same GUID again raises no change notification.
            set
            {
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
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public global::System.Guid TariffID
        {
            get
            {
                return _TariffID;
            }
            // Unlike ID, there is no equality check here: assigning the current value still raises
            // both notifications, and a tracked entity then treats TariffID as modified.
            set
            {
                ReportPropertyChanging("TariffID");
                _TariffID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("TariffID");
            }
        }
        private global::System.Guid _TariffID;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public global::System.Int32 Concept
        {
            get
            {
                return _Concept;
            }
            // Concept is a non-nullable Int32 and any integer is accepted; no range check is made
            // here.
            set
            {
                ReportPropertyChanging("Concept");
                _Concept = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Concept");
            }
        }
        private global::System.Int32 _Concept;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.String TariffUnit
        {
            get
            {
                return _TariffUnit;
            }
            // Passing true to SetValidValue allows null, matching IsNullable=true on the
            // attribute; a null unit is stored as is.
            set
            {
                ReportPropertyChanging("TariffUnit");
                _TariffUnit = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("TariffUnit");
            }
        }
        private global::System.String _TariffUnit;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Boolean> IsExpense
        {
            get
            {
                return _IsExpense;
            }
            // Null is a valid value here and means the flag is unset; IsExpense_ below reads that
            // state as false.
            set
            {
                ReportPropertyChanging("IsExpense");
                _IsExpense = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("IsExpense");
            }
        }
        private Nullable<global::System.Boolean> _IsExpense;

        #endregion

        #region Navigation Properties
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnoreAttribute()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_Tariffs_TariffConcepts", "Tariff")]
        public Tariff Tariff
        {
            // Reads the Value of the Tariff end of FK_Tariffs_TariffConcepts; it is null when no
            // related Tariff is attached or loaded. The association and role strings must match
            // the assembly attribute exactly, or the RelationshipManager cannot resolve the end.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Tariff>("QuareTix.DB.PV3.FK_Tariffs_TariffConcepts", "Tariff").Value;
            }
            // Assigning through the same EntityReference attaches or detaches the related Tariff,
            // and the context keeps this in step with TariffID.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Tariff>("QuareTix.DB.PV3.FK_Tariffs_TariffConcepts", "Tariff").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<Tariff> TariffReference
        {
            get
            {
                // Returns the EntityReference itself, which callers use for explicit loading or to
                // work with the link without reading Value.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Tariff>("QuareTix.DB.PV3.FK_Tariffs_TariffConcepts", "Tariff");
            }
            set
            {
                // A null assignment is ignored, so the existing reference stays in place; a
                // non-null one is installed through InitializeRelatedReference, as happens when a
                // serialized entity is rebuilt.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Tariff>("QuareTix.DB.PV3.FK_Tariffs_TariffConcepts", "Tariff", value);
                }
            }
        }
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnoreAttribute()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_TariffConcepts_TariffRangeValues", "TariffRangeValue")]
        public EntityCollection<TariffRangeValue> TariffRangeValues
        {
            get
            {
                // Returns the live collection of range values for the
                // FK_TariffConcepts_TariffRangeValues association; adding or removing items
                // changes the relationship.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<TariffRangeValue>("QuareTix.DB.PV3.FK_TariffConcepts_TariffRangeValues", "TariffRangeValue");
            }
            set
            {
                // As with TariffReference, null is skipped and the current collection is kept.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<TariffRangeValue>("QuareTix.DB.PV3.FK_TariffConcepts_TariffRangeValues", "TariffRangeValue", value);
                }
            }
        }

        #endregion
        #region Non-Mapped Data Properties
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        public bool IsExpense_
        {
            get
            {
              // Collapses the three-state flag to two: true stays true, while both false and null
              // read as false. For example, a concept loaded with IsExpense null reports
              // IsExpense_ == false.
              if (IsExpense.HasValue)
                return (IsExpense.Value);
              return false;
            }
            set
            {
                // Writing through this wrapper always stores true or false, so it cannot reset
                // IsExpense to null, and the write goes through the mapped setter's change
                // notifications.
                IsExpense = value;
            }
        }


        #endregion
    }
}
