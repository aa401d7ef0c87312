/*
 * Holds one battery product as an Entity Framework entity that derives from Product and is also
 * marked for DataContract serialization. Every nullable double setter runs the same sequence: a
 * partial "Changing" hook, a change-tracking notice, the store, a changed notice and a partial
 * "Changed" hook. The navigation properties keep no fields of their own. They read and write
 * related entities through the inherited RelationshipManager, using relationship and role name
 * strings that must match the QuareTix.DB.PV3 model. Three computed properties at the end derive
 * values from this state: a localized construction label, the pack voltage and the capacity at
 * current 10.
 */
namespace QuareTix.PV.Contracts.Model {
    #region Contexts
    
    using System;
    using System.ComponentModel;
    using System.Data.EntityClient;
    using System.Data.Objects;
    using System.Data.Objects.DataClasses;
    using System.Linq;
    using System.Runtime.Serialization;
    using System.Xml.Serialization;
    
    /// <summary>
    /// No Metadata Documentation available.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(IsReference=true, Namespace="")]
    [System.Data.Objects.DataClasses.EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="Products_PVBattery")]
    [AlsavexProduct3("24D51568-8DAC-4897-9376-67E2F05E278F")]
    [global::System.Serializable]
    public partial class Products_PVBattery : Product, IProduct
    {
        #region Factory Method
        /// <summary>
        /// Create a new Products_PVBattery object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="createdAt">Initial value of the CreatedAt property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        public static Products_PVBattery CreateProducts_PVBattery(global::System.Guid id, global::System.String name, global::System.DateTime createdAt, global::System.DateTime updatedAt)
        {
            // Only the four values passed in are set, and they belong to the base type. Every
            // battery-specific double stays null and every relationship stays empty, so code that
            // calls .Value on those doubles needs them assigned first. The new object is not
            // attached to any context by this method.
            Products_PVBattery products_PVBattery = new Products_PVBattery();
            products_PVBattery.ID = id;
            products_PVBattery.Name = name;
            products_PVBattery.CreatedAt = createdAt;
            products_PVBattery.UpdatedAt = updatedAt;
            return products_PVBattery;
        }
        #endregion
        #region Primitive Properties
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> RatedCapacity
        {
            // Returns the backing field as it stands, with no loading or conversion. Null means no
            // value has been assigned or stored.
            get
            {
                return _RatedCapacity;
            }
            // The setter order keeps tracking correct. The Changing hook sees the old field,
            // change tracking is told before and after the store, and the Changed hook sees the
            // new value.
            set
            {
                // Runs first with the proposed value while _RatedCapacity still holds the old one.
                // If no other part of this partial class implements the hook, the C# compiler
                // removes the call.
                OnRatedCapacityChanging(value);
                // Must come before the assignment so the change tracker can record the original
                // value. The string has to match the mapped property name, so renaming the
                // property means changing every such string in this setter.
                ReportPropertyChanging("RatedCapacity");
                // The attribute allows null (IsNullable=true), so a null value is stored as null
                // rather than rejected.
                _RatedCapacity = StructuralObject.SetValidValue(value);
                // Called after the store so the property is marked modified with its new value and
                // PropertyChanged listeners read the updated value.
                ReportPropertyChanged("RatedCapacity");
                // Runs last, after the notices. Any logic placed in this hook sees the committed
                // value.
                OnRatedCapacityChanged();
            }
        }
        /// <summary>
        /// Backing store for RatedCapacity. It starts null for objects built by
        /// CreateProducts_PVBattery or the default constructor.
        /// </summary>
        private global::System.Nullable<global::System.Double> _RatedCapacity;
        /// <summary>
        /// Declarations only. They have no body in this part, which leaves an extension point for
        /// another partial part of the class.
        /// </summary>
        partial void OnRatedCapacityChanging(global::System.Nullable<global::System.Double> value);
        partial void OnRatedCapacityChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> ChargeEfficiency
        {
            // Same getter and setter sequence as RatedCapacity. The value is returned unchanged,
            // and no range check on the double happens in this class.
            get
            {
                return _ChargeEfficiency;
            }
            set
            {
                OnChargeEfficiencyChanging(value);
                ReportPropertyChanging("ChargeEfficiency");
                // Stores the value, null included, between the changing and changed notices, like
                // every scalar setter here.
                _ChargeEfficiency = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ChargeEfficiency");
                OnChargeEfficiencyChanged();
            }
        }
        /// <summary>
        /// Backing field for ChargeEfficiency, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _ChargeEfficiency;
        partial void OnChargeEfficiencyChanging(global::System.Nullable<global::System.Double> value);
        partial void OnChargeEfficiencyChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> DischargeEfficiency
        {
            // Same tracked pattern as the other scalars. DischargeEfficiency and ChargeEfficiency
            // are independent, and nothing here relates one to the other.
            get
            {
                return _DischargeEfficiency;
            }
            set
            {
                OnDischargeEfficiencyChanging(value);
                ReportPropertyChanging("DischargeEfficiency");
                _DischargeEfficiency = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("DischargeEfficiency");
                OnDischargeEfficiencyChanged();
            }
        }
        /// <summary>
        /// Backing field for DischargeEfficiency, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _DischargeEfficiency;
        partial void OnDischargeEfficiencyChanging(global::System.Nullable<global::System.Double> value);
        partial void OnDischargeEfficiencyChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Selfdischarge
        {
            // Same tracked pattern. The property name string "Selfdischarge" must keep this exact
            // casing to match the property it reports.
            get
            {
                return _Selfdischarge;
            }
            set
            {
                OnSelfdischargeChanging(value);
                ReportPropertyChanging("Selfdischarge");
                _Selfdischarge = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Selfdischarge");
                OnSelfdischargeChanged();
            }
        }
        /// <summary>
        /// Backing field for Selfdischarge, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _Selfdischarge;
        partial void OnSelfdischargeChanging(global::System.Nullable<global::System.Double> value);
        partial void OnSelfdischargeChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> RatedVoltage
        {
            // RatedCapacityCalculated does not read this value, but RatedVoltageCalculated
            // multiplies it by NumberOfCellsSerie. It must be non-null before that computed
            // property is read.
            get
            {
                return _RatedVoltage;
            }
            set
            {
                OnRatedVoltageChanging(value);
                ReportPropertyChanging("RatedVoltage");
                // The stored value feeds RatedVoltageCalculated directly on the next read, since
                // nothing is cached.
                _RatedVoltage = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("RatedVoltage");
                OnRatedVoltageChanged();
            }
        }
        /// <summary>
        /// Backing field for RatedVoltage, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _RatedVoltage;
        partial void OnRatedVoltageChanging(global::System.Nullable<global::System.Double> value);
        partial void OnRatedVoltageChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> InternalResistance
        {
            // Same tracked pattern as the other scalars, with no validation beyond nullability.
            get
            {
                return _InternalResistance;
            }
            set
            {
                OnInternalResistanceChanging(value);
                ReportPropertyChanging("InternalResistance");
                _InternalResistance = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("InternalResistance");
                OnInternalResistanceChanged();
            }
        }
        /// <summary>
        /// Backing field for InternalResistance, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _InternalResistance;
        partial void OnInternalResistanceChanging(global::System.Nullable<global::System.Double> value);
        partial void OnInternalResistanceChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Length
        {
            // Length, Width and Height are stored separately with the same tracked setter. No
            // volume or other value is derived from them in this class.
            get
            {
                return _Length;
            }
            set
            {
                OnLengthChanging(value);
                ReportPropertyChanging("Length");
                _Length = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Length");
                OnLengthChanged();
            }
        }
        /// <summary>
        /// Backing field for Length, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _Length;
        partial void OnLengthChanging(global::System.Nullable<global::System.Double> value);
        partial void OnLengthChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Width
        {
            // Same tracked pattern as Length.
            get
            {
                return _Width;
            }
            set
            {
                OnWidthChanging(value);
                ReportPropertyChanging("Width");
                _Width = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Width");
                OnWidthChanged();
            }
        }
        /// <summary>
        /// Backing field for Width, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _Width;
        partial void OnWidthChanging(global::System.Nullable<global::System.Double> value);
        partial void OnWidthChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Height
        {
            // Same tracked pattern as Length.
            get
            {
                return _Height;
            }
            set
            {
                OnHeightChanging(value);
                ReportPropertyChanging("Height");
                _Height = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Height");
                OnHeightChanged();
            }
        }
        /// <summary>
        /// Backing field for Height, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _Height;
        partial void OnHeightChanging(global::System.Nullable<global::System.Double> value);
        partial void OnHeightChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Weight
        {
            // Same tracked pattern. No value derived in this class reads Weight.
            get
            {
                return _Weight;
            }
            set
            {
                OnWeightChanging(value);
                ReportPropertyChanging("Weight");
                _Weight = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Weight");
                OnWeightChanged();
            }
        }
        /// <summary>
        /// Backing field for Weight, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _Weight;
        partial void OnWeightChanging(global::System.Nullable<global::System.Double> value);
        partial void OnWeightChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> HeatCapacity
        {
            // Same tracked pattern as the other scalars.
            get
            {
                return _HeatCapacity;
            }
            set
            {
                OnHeatCapacityChanging(value);
                ReportPropertyChanging("HeatCapacity");
                _HeatCapacity = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("HeatCapacity");
                OnHeatCapacityChanged();
            }
        }
        /// <summary>
        /// Backing field for HeatCapacity, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _HeatCapacity;
        partial void OnHeatCapacityChanging(global::System.Nullable<global::System.Double> value);
        partial void OnHeatCapacityChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> EmissionCoefficient
        {
            // Same tracked pattern as the other scalars.
            get
            {
                return _EmissionCoefficient;
            }
            set
            {
                OnEmissionCoefficientChanging(value);
                ReportPropertyChanging("EmissionCoefficient");
                _EmissionCoefficient = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("EmissionCoefficient");
                OnEmissionCoefficientChanged();
            }
        }
        /// <summary>
        /// Backing field for EmissionCoefficient, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _EmissionCoefficient;
        partial void OnEmissionCoefficientChanging(global::System.Nullable<global::System.Double> value);
        partial void OnEmissionCoefficientChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> ConvectionCoefficient
        {
            // Same tracked pattern as the other scalars.
            get
            {
                return _ConvectionCoefficient;
            }
            set
            {
                OnConvectionCoefficientChanging(value);
                ReportPropertyChanging("ConvectionCoefficient");
                _ConvectionCoefficient = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ConvectionCoefficient");
                OnConvectionCoefficientChanged();
            }
        }
        /// <summary>
        /// Backing field for ConvectionCoefficient, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _ConvectionCoefficient;
        partial void OnConvectionCoefficientChanging(global::System.Nullable<global::System.Double> value);
        partial void OnConvectionCoefficientChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> LifeCycles
        {
            // Same tracked pattern. LifeCycles and the four numbered LifeCycles properties below
            // are stored independently, and no code here relates them.
            get
            {
                return _LifeCycles;
            }
            set
            {
                OnLifeCyclesChanging(value);
                ReportPropertyChanging("LifeCycles");
                _LifeCycles = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("LifeCycles");
                OnLifeCyclesChanged();
            }
        }
        /// <summary>
        /// Backing field for LifeCycles, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _LifeCycles;
        partial void OnLifeCyclesChanging(global::System.Nullable<global::System.Double> value);
        partial void OnLifeCyclesChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> NumberOfCellsSerie
        {
            // Stored as a nullable double, so a fractional count passes through this setter
            // unchanged. RatedVoltageCalculated uses it as the series multiplier.
            get
            {
                return _NumberOfCellsSerie;
            }
            set
            {
                OnNumberOfCellsSerieChanging(value);
                ReportPropertyChanging("NumberOfCellsSerie");
                // Because RatedVoltageCalculated reads this field on every access, a change here
                // shows up in the next read of the calculated voltage.
                _NumberOfCellsSerie = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("NumberOfCellsSerie");
                OnNumberOfCellsSerieChanged();
            }
        }
        /// <summary>
        /// Backing field for NumberOfCellsSerie, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _NumberOfCellsSerie;
        partial void OnNumberOfCellsSerieChanging(global::System.Nullable<global::System.Double> value);
        partial void OnNumberOfCellsSerieChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> NumberOfCellsParallel
        {
            // Same tracked pattern as NumberOfCellsSerie, also a double. No computed property in
            // this class reads it.
            get
            {
                return _NumberOfCellsParallel;
            }
            set
            {
                OnNumberOfCellsParallelChanging(value);
                ReportPropertyChanging("NumberOfCellsParallel");
                _NumberOfCellsParallel = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("NumberOfCellsParallel");
                OnNumberOfCellsParallelChanged();
            }
        }
        /// <summary>
        /// Backing field for NumberOfCellsParallel, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _NumberOfCellsParallel;
        partial void OnNumberOfCellsParallelChanging(global::System.Nullable<global::System.Double> value);
        partial void OnNumberOfCellsParallelChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> LifeCycles20
        {
            // Same tracked pattern as the other scalars.
            get
            {
                return _LifeCycles20;
            }
            set
            {
                OnLifeCycles20Changing(value);
                ReportPropertyChanging("LifeCycles20");
                _LifeCycles20 = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("LifeCycles20");
                OnLifeCycles20Changed();
            }
        }
        /// <summary>
        /// Backing field for LifeCycles20, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _LifeCycles20;
        partial void OnLifeCycles20Changing(global::System.Nullable<global::System.Double> value);
        partial void OnLifeCycles20Changed();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> LifeCycles40
        {
            // Same tracked pattern as the other scalars.
            get
            {
                return _LifeCycles40;
            }
            set
            {
                OnLifeCycles40Changing(value);
                ReportPropertyChanging("LifeCycles40");
                _LifeCycles40 = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("LifeCycles40");
                OnLifeCycles40Changed();
            }
        }
        /// <summary>
        /// Backing field for LifeCycles40, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _LifeCycles40;
        partial void OnLifeCycles40Changing(global::System.Nullable<global::System.Double> value);
        partial void OnLifeCycles40Changed();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> LifeCycles60
        {
            // Same tracked pattern as the other scalars.
            get
            {
                return _LifeCycles60;
            }
            set
            {
                OnLifeCycles60Changing(value);
                ReportPropertyChanging("LifeCycles60");
                _LifeCycles60 = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("LifeCycles60");
                OnLifeCycles60Changed();
            }
        }
        /// <summary>
        /// Backing field for LifeCycles60, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _LifeCycles60;
        partial void OnLifeCycles60Changing(global::System.Nullable<global::System.Double> value);
        partial void OnLifeCycles60Changed();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> LifeCycles80
        {
            // Same tracked pattern as the other scalars.
            get
            {
                return _LifeCycles80;
            }
            set
            {
                OnLifeCycles80Changing(value);
                ReportPropertyChanging("LifeCycles80");
                _LifeCycles80 = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("LifeCycles80");
                OnLifeCycles80Changed();
            }
        }
        /// <summary>
        /// Backing field for LifeCycles80, null until assigned.
        /// </summary>
        private global::System.Nullable<global::System.Double> _LifeCycles80;
        partial void OnLifeCycles80Changing(global::System.Nullable<global::System.Double> value);
        partial void OnLifeCycles80Changed();
        
        #endregion
        #region Navigation Properties
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_BatterieCapacityCurrentPoints_Products_PVBatteries", "BatterieCapac" +
            "ityCurrentPoints")]
        public EntityCollection<BatterieCapacityCurrentPoints> BatterieCapacityCurrentPoints
        {
            // Returns the collection held by the RelationshipManager for this relationship and
            // role. The strings must match the EdmRelationshipNavigationPropertyAttribute above
            // it. XmlIgnore and SoapIgnore leave it out of XML and SOAP serialization, while
            // DataMember keeps it in DataContract serialization. _RatedCapactiy searches this
            // collection.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<BatterieCapacityCurrentPoints>("QuareTix.DB.PV3.FK_BatterieCapacityCurrentPoints_Products_PVBatteries", "BatterieCapacityCurrentPoints");
            }
            set
            {
                // Assigning null is ignored and leaves the current collection in place. A non-null
                // collection is passed to InitializeRelatedCollection under the same names.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<BatterieCapacityCurrentPoints>("QuareTix.DB.PV3.FK_BatterieCapacityCurrentPoints_Products_PVBatteries", "BatterieCapacityCurrentPoints", value);
                }
            }
        }
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "Products_PVBatteryBatteryTypes", "BatteryTypes")]
        public BatteryTypes BatteryTypes
        {
            // Reads the Value of the EntityReference for this relationship. It is null when no
            // BatteryTypes entity is related or none has been loaded into the reference.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryTypes>("QuareTix.DB.PV3.Products_PVBatteryBatteryTypes", "BatteryTypes").Value;
            }
            // Assigning through Value changes the related end. Assigning null clears the
            // relationship instead of being ignored as in the Reference setter.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryTypes>("QuareTix.DB.PV3.Products_PVBatteryBatteryTypes", "BatteryTypes").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<BatteryTypes> BatteryTypesReference
        {
            // Exposes the EntityReference object itself rather than the related entity.
            // Browsable(false) hides it from property grids and designers.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryTypes>("QuareTix.DB.PV3.Products_PVBatteryBatteryTypes", "BatteryTypes");
            }
            set
            {
                // A null assignment is ignored here, unlike the BatteryTypes setter, where null
                // clears the relationship.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<BatteryTypes>("QuareTix.DB.PV3.Products_PVBatteryBatteryTypes", "BatteryTypes", value);
                }
            }
        }
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "Products_PVBatteryBatteryConstructions", "BatteryConstructions")]
        public BatteryConstructions BatteryConstructions
        {
            // Same reference pattern as BatteryTypes. _Construction reads this value and
            // dereferences it, so it must be related and present before that property is read.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryConstructions>("QuareTix.DB.PV3.Products_PVBatteryBatteryConstructions", "BatteryConstructions").Value;
            }
            // Setting Value re-points the relationship, and this changes what _Construction looks
            // up.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryConstructions>("QuareTix.DB.PV3.Products_PVBatteryBatteryConstructions", "BatteryConstructions").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<BatteryConstructions> BatteryConstructionsReference
        {
            // Returns the EntityReference for the construction relationship, with the same names
            // as the BatteryConstructions property.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryConstructions>("QuareTix.DB.PV3.Products_PVBatteryBatteryConstructions", "BatteryConstructions");
            }
            set
            {
                // Null is ignored, and a non-null reference is handed to
                // InitializeRelatedReference.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<BatteryConstructions>("QuareTix.DB.PV3.Products_PVBatteryBatteryConstructions", "BatteryConstructions", value);
                }
            }
        }
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "Products_PVBatteryBatteryApplications", "BatteryApplications")]
        public BatteryApplications BatteryApplications
        {
            // Same reference pattern as BatteryTypes. The result is null when nothing is related
            // or loaded.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryApplications>("QuareTix.DB.PV3.Products_PVBatteryBatteryApplications", "BatteryApplications").Value;
            }
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryApplications>("QuareTix.DB.PV3.Products_PVBatteryBatteryApplications", "BatteryApplications").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<BatteryApplications> BatteryApplicationsReference
        {
            get
            {
                // Returns the EntityReference itself, for the same relationship names as
                // BatteryApplications.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryApplications>("QuareTix.DB.PV3.Products_PVBatteryBatteryApplications", "BatteryApplications");
            }
            set
            {
                // Null is ignored, as in the other Reference setters.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<BatteryApplications>("QuareTix.DB.PV3.Products_PVBatteryBatteryApplications", "BatteryApplications", value);
                }
            }
        }
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "Products_PVBatteryBatteryNorms", "BatteryNorms")]
        public BatteryNorms BatteryNorms
        {
            // Same reference pattern as BatteryTypes, for the BatteryNorms relationship.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryNorms>("QuareTix.DB.PV3.Products_PVBatteryBatteryNorms", "BatteryNorms").Value;
            }
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryNorms>("QuareTix.DB.PV3.Products_PVBatteryBatteryNorms", "BatteryNorms").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<BatteryNorms> BatteryNormsReference
        {
            get
            {
                // Returns the EntityReference itself, for the same relationship names as
                // BatteryNorms.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryNorms>("QuareTix.DB.PV3.Products_PVBatteryBatteryNorms", "BatteryNorms");
            }
            set
            {
                // Null is ignored, as in the other Reference setters.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<BatteryNorms>("QuareTix.DB.PV3.Products_PVBatteryBatteryNorms", "BatteryNorms", value);
                }
            }
        }
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "Products_PVBatteryBatteryFenceConstructions", "BatteryFenceConstructions" +
            "")]
        public BatteryFenceConstructions BatteryFenceConstructions
        {
            // Same reference pattern as BatteryTypes. The role name in the attribute is split
            // across a concatenation with an empty string, which still equals
            // "BatteryFenceConstructions".
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryFenceConstructions>("QuareTix.DB.PV3.Products_PVBatteryBatteryFenceConstructions", "BatteryFenceConstructions").Value;
            }
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryFenceConstructions>("QuareTix.DB.PV3.Products_PVBatteryBatteryFenceConstructions", "BatteryFenceConstructions").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<BatteryFenceConstructions> BatteryFenceConstructionsReference
        {
            get
            {
                // Returns the EntityReference itself, for the same relationship names as
                // BatteryFenceConstructions.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<BatteryFenceConstructions>("QuareTix.DB.PV3.Products_PVBatteryBatteryFenceConstructions", "BatteryFenceConstructions");
            }
            set
            {
                // Null is ignored, as in the other Reference setters.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<BatteryFenceConstructions>("QuareTix.DB.PV3.Products_PVBatteryBatteryFenceConstructions", "BatteryFenceConstructions", value);
                }
            }
        }
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_PVBatterieSystems_PVBatteries", "Products_PVBatterieSystems")]
        public EntityCollection<Products_PVBatterieSystem> Products_PVBatterieSystems
        {
            // Same collection pattern as BatterieCapacityCurrentPoints, under the
            // FK_PVBatterieSystems_PVBatteries relationship. It returns the related
            // Products_PVBatterieSystem entities.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<Products_PVBatterieSystem>("QuareTix.DB.PV3.FK_PVBatterieSystems_PVBatteries", "Products_PVBatterieSystems");
            }
            set
            {
                // Null is ignored, and a non-null collection is handed to
                // InitializeRelatedCollection.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<Products_PVBatterieSystem>("QuareTix.DB.PV3.FK_PVBatterieSystems_PVBatteries", "Products_PVBatterieSystems", value);
                }
            }
        }

        #endregion

        /// <summary>
        /// Read-only and not mapped in the model, so it is recomputed on each read and never saved.
        /// </summary>
        public string _Construction
        {
            get
            {
                // A new BatterieTranslation is built on every read, so nothing from a previous
                // read is reused.
                BatterieTranslation bt = new BatterieTranslation();
                // Indexes the localized construction lookup by the related construction's ID.
                // BatteryConstructions must be related and present, because its ID is read
                // directly, and the lookup has to contain that ID.
                return bt.GetLocalizedAvailableAvailableConstructions()[this.BatteryConstructions.ID];
            }
        }

        /// <summary>
        /// Derived on each read from two stored scalars and not mapped or saved.
        /// </summary>
        public double RatedVoltageCalculated
        {
            get
            {
                // Multiplies the per-cell rated voltage by the series count. For example,
                // RatedVoltage 3.2 and NumberOfCellsSerie 4 give 12.8. If either value is null,
                // Nullable.Value throws InvalidOperationException.
                return this.RatedVoltage.Value * this.NumberOfCellsSerie.Value;
            }
        }

        /// <summary>
        /// Derived from the capacity/current points rather than from the stored RatedCapacity
        /// scalar, so the two can differ.
        /// </summary>
        public double _RatedCapactiy
        {
            get
            {
                // Takes only the first point whose Current equals 10. With points (Current 5,
                // Capacity 90) and (Current 10, Capacity 100), the result is 100. The search
                // covers whatever the collection currently holds.
                var bc = this.BatterieCapacityCurrentPoints.FirstOrDefault(c => c.Current == 10);
                // When no point has Current 10, this branch chooses the result.
                if (bc == null)
                {
                    // Returns 0.0 instead of throwing, so a missing point and a zero capacity look
                    // the same to the caller. If a point is found, its Capacity must be non-null,
                    // because .Value is read on it.
                    return 0.0;
                }
                else return bc.Capacity.Value;
            }
        }
    }

    #endregion

}
