/*
 * Maps one database entity of the PV3 model as a change-tracked Entity Framework object that can
 * also travel in WCF data contracts. A static factory sets the four required values, which are
 * inherited from Product because this class does not declare them. Each mapped scalar setter wraps
 * its assignment in ReportPropertyChanging and ReportPropertyChanged, so the object context's
 * change tracker and property-change listeners see each edit. Two navigation properties reach
 * child rows, efficiency points and MPP entries, through the relationship manager rather than
 * through fields. The hand-written members at the end derive figures from the InvMPP rows and add
 * unmapped values that are neither stored nor sent in data contracts.
 */
using System;
using System.Data.Objects.DataClasses;
using System.Linq;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.Xml.Serialization;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Contracts.Model
{
    /// <summary>
    /// The EdmEntityType namespace and name bind this class to an entity of the conceptual model,
    /// so they and the relationship strings below must keep matching that model or mapping fails at
    /// runtime. IsReference = true makes the DataContract serializer preserve object identity,
    /// which lets parent and child rows that point at each other through the navigation collections
    /// be serialized without endless recursion.
    /// </summary>
    [Serializable]
    [AlsavexProduct3("E49CFC57-2127-4142-94C5-142D554DF494")]
    [EdmEntityTypeAttribute(NamespaceName = "QuareTix.DB.PV3", Name = "Products_PVInvGridConn")]
    [DataContract(IsReference = true, Namespace = "")]
    public class Products_PVInvGridConn : Product, IProduct
    {
        #region Factory Method
        
        /// <summary>
        /// Create a new Products_PVInvGridConn object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="createdAt">Initial value of the CreatedAt property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        public static Products_PVInvGridConn CreateProducts_PVInvGridConn(global::System.Guid id, global::System.String name, global::System.DateTime createdAt, global::System.DateTime updatedAt)
        {
            // Only the four inherited values are required here, because every mapped property
            // declared in this class is nullable and starts out null. The object initializer runs
            // the inherited setters, so any rules they apply also hold for objects built by this
            // factory.
            return new Products_PVInvGridConn{ID = id, Name = name, CreatedAt = createdAt, UpdatedAt = updatedAt};
        }
        
        #endregion

        #region Primitive Properties
        
        /// <summary>
        /// Each scalar property in this region follows one pattern: a private backing field, a
        /// plain getter, and a setter that brackets the store with change notifications.
        /// IsNullable=true on the attribute matches the Double? type, so null is a legal stored
        /// value and is not turned into 0.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? DC_PowerRating
        {
            get
            {
                return _DC_PowerRating;
            }
            set
            {
                // ReportPropertyChanging must run before the field changes and
                // ReportPropertyChanged after it, each with the exact mapped property name, so the
                // tracker can record the edit for SaveChanges and listeners see a consistent
                // value; swapping the order or renaming only the string would break that.
                this.ReportPropertyChanging("DC_PowerRating");
                // SetValidValue is the framework's validation step for scalar values; every setter
                // here routes through it so all of them keep the same shape.
                _DC_PowerRating = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("DC_PowerRating");
            }
        }
        /// <summary>
        /// The backing field must only be written through the setter; assigning the field directly
        /// skips both notifications, and the change would go unnoticed by the object context.
        /// </summary>
        private global::System.Double? _DC_PowerRating;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? MaxDC_Power
        {
            get
            {
                return _MaxDC_Power;
            }
            set
            {
                this.ReportPropertyChanging("MaxDC_Power");
                _MaxDC_Power = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxDC_Power");
            }
        }
        private global::System.Double? _MaxDC_Power;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? AC_PowerRating
        {
            get
            {
                return _AC_PowerRating;
            }
            set
            {
                this.ReportPropertyChanging("AC_PowerRating");
                _AC_PowerRating = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("AC_PowerRating");
            }
        }
        private global::System.Double? _AC_PowerRating;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? MaxAC_Power
        {
            get
            {
                return _MaxAC_Power;
            }
            set
            {
                this.ReportPropertyChanging("MaxAC_Power");
                _MaxAC_Power = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxAC_Power");
            }
        }
        private global::System.Double? _MaxAC_Power;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? FeedInFrom
        {
            get
            {
                return _FeedInFrom;
            }
            set
            {
                this.ReportPropertyChanging("FeedInFrom");
                _FeedInFrom = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("FeedInFrom");
            }
        }
        private global::System.Double? _FeedInFrom;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? StandbyConsumption
        {
            get
            {
                return _StandbyConsumption;
            }
            set
            {
                this.ReportPropertyChanging("StandbyConsumption");
                _StandbyConsumption = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("StandbyConsumption");
            }
        }
        private global::System.Double? _StandbyConsumption;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? NightConsumption
        {
            get
            {
                return _NightConsumption;
            }
            set
            {
                this.ReportPropertyChanging("NightConsumption");
                _NightConsumption = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("NightConsumption");
            }
        }
        private global::System.Double? _NightConsumption;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? MatchingEtaMPP20
        {
            get
            {
                return _MatchingEtaMPP20;
            }
            set
            {
                this.ReportPropertyChanging("MatchingEtaMPP20");
                _MatchingEtaMPP20 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MatchingEtaMPP20");
            }
        }
        private global::System.Double? _MatchingEtaMPP20;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? MatchingEtaMPP100
        {
            get
            {
                return _MatchingEtaMPP100;
            }
            set
            {
                this.ReportPropertyChanging("MatchingEtaMPP100");
                _MatchingEtaMPP100 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MatchingEtaMPP100");
            }
        }
        private global::System.Double? _MatchingEtaMPP100;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? MaxInputVoltageDC
        {
            get
            {
                return _MaxInputVoltageDC;
            }
            set
            {
                this.ReportPropertyChanging("MaxInputVoltageDC");
                _MaxInputVoltageDC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxInputVoltageDC");
            }
        }
        private global::System.Double? _MaxInputVoltageDC;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? MaxCurrentDC
        {
            get
            {
                return _MaxCurrentDC;
            }
            set
            {
                this.ReportPropertyChanging("MaxCurrentDC");
                _MaxCurrentDC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxCurrentDC");
            }
        }
        private global::System.Double? _MaxCurrentDC;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? NominalVoltageDC
        {
            get
            {
                return _NominalVoltageDC;
            }
            set
            {
                this.ReportPropertyChanging("NominalVoltageDC");
                _NominalVoltageDC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("NominalVoltageDC");
            }
        }
        private global::System.Double? _NominalVoltageDC;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? EtaEU
        {
            get
            {
                return _EtaEU;
            }
            set
            {
                this.ReportPropertyChanging("EtaEU");
                _EtaEU = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("EtaEU");
            }
        }
        private global::System.Double? _EtaEU;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? EtaCEC
        {
            get
            {
                return _EtaCEC;
            }
            set
            {
                this.ReportPropertyChanging("EtaCEC");
                _EtaCEC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("EtaCEC");
            }
        }
        private global::System.Double? _EtaCEC;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Int32? NumberOfPhases
        {
            get
            {
                return _NumberOfPhases;
            }
            set
            {
                this.ReportPropertyChanging("NumberOfPhases");
                _NumberOfPhases = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("NumberOfPhases");
            }
        }
        private global::System.Int32? _NumberOfPhases;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Boolean? WithTransformer
        {
            get
            {
                return _WithTransformer;
            }
            set
            {
                this.ReportPropertyChanging("WithTransformer");
                _WithTransformer = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("WithTransformer");
            }
        }
        private global::System.Boolean? _WithTransformer;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? ChangeOfEtaDependentOnVoltage
        {
            get
            {
                return _ChangeOfEtaDependentOnVoltage;
            }
            set
            {
                this.ReportPropertyChanging("ChangeOfEtaDependentOnVoltage");
                _ChangeOfEtaDependentOnVoltage = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("ChangeOfEtaDependentOnVoltage");
            }
        }
        private global::System.Double? _ChangeOfEtaDependentOnVoltage;
    
        /// <summary>
        /// Stored as a double and held independently of the InvMPP rows, so nothing in this class
        /// keeps it consistent with Anzahl_MPP_Tracker, which counts those rows.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? DC_InputCount
        {
            get
            {
                return _DC_InputCount;
            }
            set
            {
                this.ReportPropertyChanging("DC_InputCount");
                _DC_InputCount = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("DC_InputCount");
            }
        }
        private global::System.Double? _DC_InputCount;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? MinWireCrossSectionDC
        {
            get
            {
                return _MinWireCrossSectionDC;
            }
            set
            {
                this.ReportPropertyChanging("MinWireCrossSectionDC");
                _MinWireCrossSectionDC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MinWireCrossSectionDC");
            }
        }
        private global::System.Double? _MinWireCrossSectionDC;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? MaxWireCrossSectionDC
        {
            get
            {
                return _MaxWireCrossSectionDC;
            }
            set
            {
                this.ReportPropertyChanging("MaxWireCrossSectionDC");
                _MaxWireCrossSectionDC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxWireCrossSectionDC");
            }
        }
        private global::System.Double? _MaxWireCrossSectionDC;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Boolean? DC_IsolationSwitch
        {
            get
            {
                return _DC_IsolationSwitch;
            }
            set
            {
                this.ReportPropertyChanging("DC_IsolationSwitch");
                _DC_IsolationSwitch = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("DC_IsolationSwitch");
            }
        }
        private global::System.Boolean? _DC_IsolationSwitch;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.String IP_ProtectionClass
        {
            get
            {
                return _IP_ProtectionClass;
            }
            set
            {
                this.ReportPropertyChanging("IP_ProtectionClass");
                // For reference types the setter passes true as the second argument, declaring the
                // column nullable to match IsNullable=true on the attribute.
                _IP_ProtectionClass = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("IP_ProtectionClass");
            }
        }
        private global::System.String _IP_ProtectionClass;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? MinWireCrossSectionAC
        {
            get
            {
                return _MinWireCrossSectionAC;
            }
            set
            {
                this.ReportPropertyChanging("MinWireCrossSectionAC");
                _MinWireCrossSectionAC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MinWireCrossSectionAC");
            }
        }
        private global::System.Double? _MinWireCrossSectionAC;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Double? MaxWireCrossSectionAC
        {
            get
            {
                return _MaxWireCrossSectionAC;
            }
            set
            {
                this.ReportPropertyChanging("MaxWireCrossSectionAC");
                _MaxWireCrossSectionAC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxWireCrossSectionAC");
            }
        }
        private global::System.Double? _MaxWireCrossSectionAC;
    
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Int32? ParalellOperating
        {
            get
            {
                return _ParalellOperating;
            }
            set
            {
                this.ReportPropertyChanging("ParalellOperating");
                _ParalellOperating = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("ParalellOperating");
            }
        }
        private global::System.Int32? _ParalellOperating;
    
        /// <summary>
        /// Binary column held as a byte array and read through GetValidValue. Assign a new array to
        /// change it: editing the returned array in place bypasses the setter, so no change
        /// notification is raised and the edit is not tracked.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Byte[] DimensioningRules
        {
            get
            {
                return StructuralObject.GetValidValue(_DimensioningRules);
            }
            set
            {
                this.ReportPropertyChanging("DimensioningRules");
                // The true argument marks the binary column as nullable, the same as on the string
                // property above.
                _DimensioningRules = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("DimensioningRules");
            }
        }
        private global::System.Byte[] _DimensioningRules;

        #endregion
        #region Navigation Properties
        
        /// <summary>
        /// XmlIgnore and SoapIgnore drop the collection from XML and SOAP serialization, while
        /// DataMember keeps it in data-contract messages. IsReference on the class lets the
        /// back-references held by the child rows be written.
        /// </summary>
        [XmlIgnore]
        [SoapIgnore]
        [DataMember()]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_InvEfficiencyPoints_PVInvGridConns", "InvEfficiencyPoints")]
        public EntityCollection<global::QuareTix.PV.Contracts.Model.InvEfficiencyPoint> InvEfficiencyPoints
        {
            get
            {
                // The relationship is found by its full name, the model namespace plus the
                // association named in the attribute above, and by the target role
                // "InvEfficiencyPoints". The collection lives in the relationship manager rather
                // than in a field of this class.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<global::QuareTix.PV.Contracts.Model.InvEfficiencyPoint>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvGridConns", "InvEfficiencyPoints");
            }
            set
            {
                // Only a non-null collection is handed to InitializeRelatedCollection, which is
                // how a collection built during deserialization gets attached. Assigning null
                // therefore leaves the current collection in place instead of clearing it.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<global::QuareTix.PV.Contracts.Model.InvEfficiencyPoint>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvGridConns", "InvEfficiencyPoints", value);
                }
            }
        }
        
        /// <summary>
        /// Same pattern for the MPP rows, under association FK_InvMpp_PVInvGridConns and role
        /// InvMPP; every member in the region below reads these rows.
        /// </summary>
        [XmlIgnore]
        [SoapIgnore]
        [DataMember()]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_InvMpp_PVInvGridConns", "InvMPP")]
        public EntityCollection<global::QuareTix.PV.Contracts.Model.InvMPP> InvMPP
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<global::QuareTix.PV.Contracts.Model.InvMPP>("QuareTix.DB.PV3.FK_InvMpp_PVInvGridConns", "InvMPP");
            }
            set
            {
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<global::QuareTix.PV.Contracts.Model.InvMPP>("QuareTix.DB.PV3.FK_InvMpp_PVInvGridConns", "InvMPP", value);
                }
            }
        }

        #endregion

        #region additionalContent

        /// <summary>
        /// Counts whatever InvMPP rows the collection currently holds. Unlike the Mpp1 getters it
        /// does not call Load first, so on an entity whose rows were never loaded the count may be
        /// 0. It is get-only and has no DataMember, so it is not part of the data contract.
        /// </summary>
        public int Anzahl_MPP_Tracker { get { return InvMPP.Count(); } }

        /// <summary>
        /// These four auto-properties carry no Edm attribute and no DataMember. Entity Framework
        /// does not persist them, DataContract serialization skips them, and setting them raises no
        /// change notification. Their values exist only in this object instance and default to 0.
        /// </summary>
        public double MaxCurrentPerMPP_Tracker { get; set; }
        public double MaxPowerPerMPP_Tracker { get; set; }

        public double U_MPP_Min { get; set; }

        public double U_MPP_Max { get; set; }

        /// <summary>
        /// Returns true when InvMPP holds at least one row and every row Equals the first, as
        /// decided by the InvMPP type's Equals; an empty collection gives false. Example: three
        /// rows that all compare equal to the first give a count of 3 against Count() of 3, so
        /// true; if one row differs, 2 against 3 gives false.
        /// </summary>
        public bool MppTrackerAreEqual()
        {
            var anObj = InvMPP.FirstOrDefault();

            // With no rows there is nothing to compare, so the empty case is answered as false,
            // not as vacuously true.
            if (anObj == null)
            {
                return false;
            }

            // Select(c => c) followed by ToList copies the rows into a List so that List.FindAll
            // can be used; the entity collection itself is not changed.
            var aList = InvMPP
                .Select(c => c)
                .ToList();

            // The count includes the first row itself, since it equals itself; a collection with a
            // single row gives 1 and the method returns true.
            var count = aList.FindAll(m => m.Equals(anObj)).Count;

            // InvMPP.Count() enumerates the collection a second time instead of using aList.Count;
            // both see the same rows here.
            return count == InvMPP.Count();
        }

        /// <summary>
        /// Minimum MPP voltage of the row whose Postion is 0, or 0 when no such row exists.
        /// Example: rows at Postion 0 with U_MPP_Min 200 and at Postion 1 with 180 give 200, and
        /// the other row is ignored. Because 0 also stands for no row, a caller cannot tell a
        /// missing position-zero row from a real zero.
        /// </summary>
        public double Mpp1_U_MPP_Min 
        { 
            get 
            {
                // Loads the rows from the store only when they are not yet loaded, so repeated
                // reads do not query again. Load goes through the entity's object context, so the
                // entity has to be attached whenever the rows are still unloaded.
                if (!InvMPP.IsLoaded)
                {
                    InvMPP.Load();
                }
                // If several rows share Postion 0, FirstOrDefault takes the first one in
                // collection order.
                var first = InvMPP.FirstOrDefault(c => c.Postion == 0);
                if (first != null)
                {
                    // The explicit cast converts the row's U_MPP_Min to the double this getter
                    // returns.
                    return (double)first.U_MPP_Min;
                }

                return 0;
            }
        }

        /// <summary>
        /// Mirrors Mpp1_U_MPP_Min for the maximum voltage, with the same load step, the same
        /// Postion 0 filter and the same 0 fallback. A change to the selection rule has to be made
        /// in both getters so they keep reading the same row.
        /// </summary>
        public double Mpp1_U_MPP_Max
        {
            get
            {
                if (!InvMPP.IsLoaded)
                {
                    InvMPP.Load();
                }
                // Uses the same Postion 0 filter as the minimum getter, so both values come from
                // the same row whenever it exists.
                var first = InvMPP.FirstOrDefault(c => c.Postion == 0);
                if (first != null)
                {
                    return (double)first.U_MPP_Max;
                }

                return 0;
            }
        }

        #endregion
    }
}
