/*
 * Maps a GeneratorFuelConsumptions row of the QuareTix.DB.PV3 model to an Entity Framework
 * EntityObject that can also be sent through data-contract serialization. Every scalar setter runs
 * the same sequence: partial Changing hook, ReportPropertyChanging, assignment through
 * StructuralObject.SetValidValue, ReportPropertyChanged, partial Changed hook. That order lets the
 * object context tracking this entity see the old value before it is replaced. The two navigation
 * properties share one EntityReference from the relationship manager: one exposes the related
 * Products_Generator, the other the reference object itself.
 */
namespace QuareTix.PV.Contracts.Model
{
    using System;
    using System.ComponentModel;
    using System.Data.Objects.DataClasses;
    using System.Runtime.Serialization;
    using System.Xml.Serialization;
    
    
    /// <summary>
    /// No Metadata Documentation available.
    /// </summary>
    [DataContractAttribute(IsReference=true, Namespace="")]
    [Serializable()]
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="GeneratorFuelConsumptions")]
    public partial class GeneratorFuelConsumptions : EntityObject
    {
        #region Factory Method
        
        /// <summary>
        /// Create a new GeneratorFuelConsumptions object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="productID">Initial value of the ProductID property.</param>
        public static GeneratorFuelConsumptions CreateGeneratorFuelConsumptions(global::System.Guid id, global::System.Guid productID)
        {
            // Values go through the public setters, not the fields, so even a fresh instance runs
            // the change reporting and any hooks; Proz and FuelAmount stay null until assigned.
            GeneratorFuelConsumptions generatorFuelConsumptions = new GeneratorFuelConsumptions();
            generatorFuelConsumptions.ID = id;
            generatorFuelConsumptions.ProductID = productID;
            return generatorFuelConsumptions;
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
                // Only the key setter checks for equality, so reassigning the same ID reports
                // nothing; the other setters report a change on every assignment, even of an equal
                // value.
                if (_ID != value)
                {
                    OnIDChanging(value);
                    // The changing report has to come before the field write so change tracking
                    // can capture the current value as the original; swapping the order would lose
                    // it.
                    ReportPropertyChanging("ID");
                    _ID = StructuralObject.SetValidValue(value);
                    ReportPropertyChanged("ID");
                    OnIDChanged();
                }
            }
        }
        private global::System.Guid _ID;
        /// <summary>
        /// Hook declarations that another part of this partial class may implement; where none
        /// does, calling them has no effect.
        /// </summary>
        partial void OnIDChanging(global::System.Guid value);
        partial void OnIDChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public global::System.Guid ProductID
        {
            get
            {
                return _ProductID;
            }
            set
            {
                OnProductIDChanging(value);
                ReportPropertyChanging("ProductID");
                _ProductID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ProductID");
                OnProductIDChanged();
            }
        }
        private global::System.Guid _ProductID;
        partial void OnProductIDChanging(global::System.Guid value);
        partial void OnProductIDChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Double> Proz
        {
            get
            {
                return _Proz;
            }
            set
            {
                OnProzChanging(value);
                ReportPropertyChanging("Proz");
                _Proz = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Proz");
                OnProzChanged();
            }
        }
        /// <summary>
        /// Nullable in both the CLR type and the model (IsNullable=true), so null is a legal stored
        /// value here.
        /// </summary>
        private Nullable<global::System.Double> _Proz;
        partial void OnProzChanging(Nullable<global::System.Double> value);
        partial void OnProzChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Double> FuelAmount
        {
            get
            {
                return _FuelAmount;
            }
            set
            {
                OnFuelAmountChanging(value);
                ReportPropertyChanging("FuelAmount");
                _FuelAmount = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("FuelAmount");
                OnFuelAmountChanged();
            }
        }
        private Nullable<global::System.Double> _FuelAmount;
        partial void OnFuelAmountChanging(Nullable<global::System.Double> value);
        partial void OnFuelAmountChanged();

        #endregion

        #region Navigation Properties
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_GeneratorFuelConsumptions_Generator", "Products_Generators")]
        public Products_Generator Products_Generators
        {
            // XmlIgnore and SoapIgnore keep the related generator out of XML and SOAP output,
            // while DataMember still includes it in data-contract serialization. There,
            // IsReference=true writes a shared or circular object once and refers to it
            // afterwards.
            get
            {
                // The association name and role name must match the
                // EdmRelationshipNavigationProperty attribute above, or the lookup fails.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_Generator>("QuareTix.DB.PV3.FK_GeneratorFuelConsumptions_Generator", "Products_Generators").Value;
            }
            // Assigning Value re-points the association; assigning null removes the current link.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_Generator>("QuareTix.DB.PV3.FK_GeneratorFuelConsumptions_Generator", "Products_Generators").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<Products_Generator> Products_GeneratorsReference
        {
            // Returns the reference object itself, which offers Load and IsLoaded, whereas the
            // property above yields only the related entity.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_Generator>("QuareTix.DB.PV3.FK_GeneratorFuelConsumptions_Generator", "Products_Generators");
            }
            set
            {
                // A null value is ignored, leaving the existing reference in place; a non-null one
                // is bound to this entity through InitializeRelatedReference.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Products_Generator>("QuareTix.DB.PV3.FK_GeneratorFuelConsumptions_Generator", "Products_Generators", value);
                }
            }
        }

        #endregion
    }
}
