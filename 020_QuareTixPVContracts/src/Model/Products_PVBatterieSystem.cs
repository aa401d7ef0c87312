/*
 * Defines an Entity Framework entity for a PV battery system that derives from Product and adds
 * one required Guid, a reference to a single Products_PVBattery, and a set of optional numeric
 * settings. Every scalar setter follows the same three steps (report changing, store through
 * StructuralObject.SetValidValue, report changed), so an ObjectContext that tracks the entity sees
 * each edit with both old and new values. The navigation members keep no fields of their own: they
 * read and write the related battery through the entity's RelationshipManager, so that state lives
 * with the relationship tracking rather than in this object. The factory method fills only the
 * non-nullable values, and the DataMember attributes make the class travel whole across WCF data
 * contracts.
 */
#pragma warning disable 109, 114, 219, 429, 162

namespace QuareTix.PV.Contracts.Model
{
    using System;
    using System.ServiceModel;
    using System.Xml.Serialization;
    using System.Runtime.CompilerServices;
    using System.Runtime.Serialization;
    using System.ComponentModel;
    using global::System.Data.Objects.DataClasses;
    using global::System.Data.Objects;
    using global::System.Data;
    using global::System.Data.EntityClient;
    using global::QuareTix.Common;

    /// <summary>
    /// The Edm attribute ties this class to the Products_PVBatterieSystem entity in the
    /// QuareTix.DB.PV3 model; renaming the class or any mapped property without updating the model
    /// breaks materialization. IsReference=true on the data contract preserves object identity and
    /// allows cycles when the graph is sent between services.
    /// </summary>
    [global::System.Data.Objects.DataClasses.EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="Products_PVBatterieSystem")]
    [Serializable()]
    [DataContract(IsReference=true, Namespace="")]
    public class Products_PVBatterieSystem : Product
    {
        #region Factory Method
    
        /// <summary>
        /// Create a new Products_PVBatterieSystem object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="createdAt">Initial value of the CreatedAt property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        /// <param name="batteryID">Initial value of the BatteryID property.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Products_PVBatterieSystem CreateProducts_PVBatterieSystem(global::System.Guid id, string name, global::System.DateTime createdAt, global::System.DateTime updatedAt, global::System.Guid batteryID)
        {
            // The object is built with the parameterless constructor and then filled through the
            // public setters, so each assignment raises the same change notifications as any later
            // edit.
            Products_PVBatterieSystem products_PVBatterieSystem = new Products_PVBatterieSystem();
            // ID, Name, CreatedAt and UpdatedAt are not declared in this class; they come from the
            // Product base type, and the factory takes them because each is required for the
            // entity.
            products_PVBatterieSystem.ID = id;
            products_PVBatterieSystem.Name = name;
            products_PVBatterieSystem.CreatedAt = createdAt;
            products_PVBatterieSystem.UpdatedAt = updatedAt;
            // BatteryID is the only scalar declared here that the factory requires. All the
            // nullable settings below start as null, and the Products_PVBatteries reference is
            // left unset, so callers assign those separately.
            products_PVBatterieSystem.BatteryID = batteryID;
            return products_PVBatterieSystem;
        }
        #endregion
        #region Primitive Properties
    
        /// <summary>
        /// Mapped as a required, non-key column. The class does not link this Guid to the
        /// Products_PVBatteries reference in its own code; a caller that changes one should check
        /// whether the other still agrees.
        /// </summary>
        [DataMember]
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        public global::System.Guid BatteryID
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // The getter returns the stored field directly. It does no loading, conversion or
                // defaulting.
                return _BatteryID;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                // ReportPropertyChanging must run before the field changes so the change tracker
                // can capture the old value. ReportPropertyChanged must follow the assignment;
                // dropping or reordering either call leaves tracking out of step with the stored
                // value.
                this.ReportPropertyChanging("BatteryID");
                // The stored value is whatever SetValidValue returns rather than the raw argument,
                // which keeps every mapped property going through the same validation entry point.
                _BatteryID = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("BatteryID");
            }
        }
        /// <summary>
        /// Backing field. Writing it directly from inside the class skips both notifications, so
        /// the context would not record the change and it would not be saved.
        /// </summary>
        private global::System.Guid _BatteryID;
    
        /// <summary>
        /// Nullable in both the model and the CLR type, so null means no value was given, which is
        /// different from zero. The same holds for every Nullable property that follows.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> NominalPower
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _NominalPower;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("NominalPower");
                // The nullable overload of SetValidValue is used here, so null is accepted and
                // stored as is.
                _NominalPower = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("NominalPower");
            }
        }
        /// <summary>
        /// Backing field for NominalPower; it starts as null until a value is set.
        /// </summary>
        private Nullable<double> _NominalPower;
    
        /// <summary>
        /// Nothing in this class compares MaxCharge with MaxDischarge or with NominalPower, so any
        /// range checks must happen before values are assigned.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> MaxCharge
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _MaxCharge;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("MaxCharge");
                // Same changing / store / changed order as the other setters. Each of these
                // setters keeps that order and uses its own property name string.
                _MaxCharge = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxCharge");
            }
        }
        private Nullable<double> _MaxCharge;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> MaxDischarge
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _MaxDischarge;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("MaxDischarge");
                _MaxDischarge = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxDischarge");
            }
        }
        private Nullable<double> _MaxDischarge;
    
        /// <summary>
        /// BatteryVoltage is an independent optional value; the class derives nothing from it.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> BatteryVoltage
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _BatteryVoltage;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("BatteryVoltage");
                _BatteryVoltage = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("BatteryVoltage");
            }
        }
        private Nullable<double> _BatteryVoltage;
    
        /// <summary>
        /// NumberOfBatteriesParallel is the only int setting; all the other optional settings are
        /// doubles.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<int> NumberOfBatteriesParallel
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _NumberOfBatteriesParallel;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("NumberOfBatteriesParallel");
                // The Nullable<int> overload of SetValidValue is used, so null and any int,
                // including zero or negative values, are stored without checks in this class.
                _NumberOfBatteriesParallel = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("NumberOfBatteriesParallel");
            }
        }
        private Nullable<int> _NumberOfBatteriesParallel;
    
        /// <summary>
        /// E0, E25, E50, E75, E100 and E125 form a series of six separate nullable columns. The
        /// class does not require them to be filled together or to be in any order.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> E0
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _E0;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("E0");
                // The name string passed to the Report calls must match the mapped property name
                // exactly, here "E0"; a mismatch would report a change on the wrong member.
                _E0 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("E0");
            }
        }
        private Nullable<double> _E0;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> E25
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _E25;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("E25");
                _E25 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("E25");
            }
        }
        private Nullable<double> _E25;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> E50
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _E50;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("E50");
                _E50 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("E50");
            }
        }
        private Nullable<double> _E50;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> E75
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _E75;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("E75");
                _E75 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("E75");
            }
        }
        private Nullable<double> _E75;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> E100
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _E100;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("E100");
                _E100 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("E100");
            }
        }
        private Nullable<double> _E100;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> E125
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _E125;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("E125");
                _E125 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("E125");
            }
        }
        private Nullable<double> _E125;
    
        /// <summary>
        /// MaxSoc and MinSoc are two separate columns, and no code here checks that MinSoc is below
        /// MaxSoc.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> MaxSoc
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _MaxSoc;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("MaxSoc");
                _MaxSoc = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxSoc");
            }
        }
        private Nullable<double> _MaxSoc;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> MinSoc
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _MinSoc;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("MinSoc");
                _MinSoc = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MinSoc");
            }
        }
        private Nullable<double> _MinSoc;
    
        /// <summary>
        /// SocMin is a distinct column from MinSoc despite the similar names; setting one does not
        /// change the other.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> SocMin
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _SocMin;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("SocMin");
                _SocMin = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("SocMin");
            }
        }
        private Nullable<double> _SocMin;
    
        /// <summary>
        /// SocBoostStart, SocBoostEnd, SocFloatStart, SocFullEnd and SocEqualEnd are independent
        /// nullable doubles; no ordering between start and end values is enforced here.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> SocBoostStart
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _SocBoostStart;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("SocBoostStart");
                _SocBoostStart = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("SocBoostStart");
            }
        }
        private Nullable<double> _SocBoostStart;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> SocBoostEnd
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _SocBoostEnd;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("SocBoostEnd");
                _SocBoostEnd = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("SocBoostEnd");
            }
        }
        private Nullable<double> _SocBoostEnd;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> SocFloatStart
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _SocFloatStart;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("SocFloatStart");
                _SocFloatStart = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("SocFloatStart");
            }
        }
        private Nullable<double> _SocFloatStart;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> SocFullEnd
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _SocFullEnd;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("SocFullEnd");
                _SocFullEnd = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("SocFullEnd");
            }
        }
        private Nullable<double> _SocFullEnd;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> SocEqualEnd
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _SocEqualEnd;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("SocEqualEnd");
                _SocEqualEnd = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("SocEqualEnd");
            }
        }
        private Nullable<double> _SocEqualEnd;
    
        /// <summary>
        /// BoostDuration, DurationFull and DurationEqualisation store plain doubles. No unit or
        /// sign is enforced by this class.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> BoostDuration
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _BoostDuration;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("BoostDuration");
                _BoostDuration = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("BoostDuration");
            }
        }
        private Nullable<double> _BoostDuration;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> DurationFull
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _DurationFull;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("DurationFull");
                _DurationFull = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("DurationFull");
            }
        }
        private Nullable<double> _DurationFull;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> DurationEqualisation
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _DurationEqualisation;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("DurationEqualisation");
                _DurationEqualisation = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("DurationEqualisation");
            }
        }
        private Nullable<double> _DurationEqualisation;
    
        /// <summary>
        /// CycleFull and CycleEqualisation are stored as doubles, not integers, so fractional
        /// values are kept as given.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> CycleFull
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _CycleFull;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("CycleFull");
                _CycleFull = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("CycleFull");
            }
        }
        private Nullable<double> _CycleFull;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember]
        public Nullable<double> CycleEqualisation
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _CycleEqualisation;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("CycleEqualisation");
                _CycleEqualisation = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("CycleEqualisation");
            }
        }
        /// <summary>
        /// Last scalar backing field; like the others it starts as null.
        /// </summary>
        private Nullable<double> _CycleEqualisation;

        #endregion

        #region Navigation Properties
    
        /// <summary>
        /// DataMember keeps the related battery in data contract serialization, while XmlIgnore and
        /// SoapIgnore leave it out of XML and SOAP serializer output. Because the class uses
        /// IsReference=true, a graph in which the battery points back to its systems can still be
        /// sent without endless recursion.
        /// </summary>
        [DataMember]
        [XmlIgnore]
        [SoapIgnore]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_PVBatterieSystems_PVBatteries", "Products_PVBattery")]
        public Products_PVBattery Products_PVBatteries
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // The value comes from the EntityReference kept by the RelationshipManager for the
                // relationship FK_PVBatterieSystems_PVBatteries and the Products_PVBattery end. It
                // is null when no battery is related or the reference has not been loaded; this
                // getter does not load it itself.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVBattery>("QuareTix.DB.PV3.FK_PVBatterieSystems_PVBatteries", "Products_PVBattery").Value;
            }
            // Assigning Value changes the relationship in the RelationshipManager rather than a
            // field on this object; assigning null removes the related battery.
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVBattery>("QuareTix.DB.PV3.FK_PVBatterieSystems_PVBatteries", "Products_PVBattery").Value = value;
            }
        }
        /// <summary>
        /// Browsable(false) hides the reference object from designer property grids, while
        /// DataMember still includes it when the entity is serialized as a data contract.
        /// </summary>
        [Browsable(false)]
        [DataMember]
        public EntityReference<Products_PVBattery> Products_PVBatteriesReference
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Returns the same EntityReference that the Products_PVBatteries property reads,
                // so loading through this reference fills the value that property then returns.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVBattery>("QuareTix.DB.PV3.FK_PVBatterieSystems_PVBatteries", "Products_PVBattery");
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                // A null value is ignored, so a serializer that supplies no reference leaves the
                // existing one alone. A non-null value is handed to InitializeRelatedReference,
                // which attaches that reference to this entity for the named relationship and end.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Products_PVBattery>("QuareTix.DB.PV3.FK_PVBatterieSystems_PVBatteries", "Products_PVBattery", value);
                }
            }
        }

        #endregion
    }
}
#pragma warning restore 1591
