// Entity classes of the product database model (EDM QuareTix.DB.PV3) that PvDbContext and
// Products_PVBattery/ProductCertificate use; their generated code was absent. Written in the
// style of the other generated entities.
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace QuareTix.PV.Contracts.Model
{
    /// <summary>Certificates of products (e.g. CEC listing).</summary>
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV3", Name = "Certificate")]
    [DataContract(IsReference = true, Namespace = "")]
    [global::System.Serializable()]
    public partial class Certificate : EntityObject
    {
        /// <summary>
        /// ID is the entity key and may not be null, which matches its non-nullable Guid type.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember()]
        public global::System.Guid ID
        {
            // The getter just returns the backing field, so reading a value never notifies the
            // change tracker.
            get { return _ID; }
            set
            {
                // This is reported before the field changes, so the tracker and PropertyChanging
                // subscribers can still see the old value.
                ReportPropertyChanging("ID");
                // For a Guid, SetValidValue returns the value unchanged.
                _ID = StructuralObject.SetValidValue(value);
                // This is called after the new value is stored, so PropertyChanged subscribers
                // read the updated ID; EF rejects a ReportPropertyChanged that has no preceding
                // ReportPropertyChanging for the same member.
                ReportPropertyChanged("ID");
            }
        }
        /// <summary>
        /// Writing this field directly would skip both notifications, and the tracker would miss
        /// the edit.
        /// </summary>
        private global::System.Guid _ID;

        /// <summary>
        /// IsNullable = true agrees with the true passed to SetValidValue below, so a null
        /// Description is stored rather than rejected.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember()]
        public string Description
        {
            get { return _Description; }
            set
            {
                ReportPropertyChanging("Description");
                // The argument true allows null; with false, SetValidValue would throw a
                // ConstraintException for a null string.
                _Description = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("Description");
            }
        }
        private string _Description;
    }

    /// <summary>Battery type catalogue (lead-acid, ...).</summary>
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV3", Name = "BatteryTypes")]
    [DataContract(IsReference = true, Namespace = "")]
    [global::System.Serializable()]
    public partial class BatteryTypes : EntityObject
    {
        /// <summary>
        /// This has the same key layout as Certificate: a non-null Guid marked as the entity key.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember()]
        public global::System.Guid ID
        {
            get { return _ID; }
            set
            {
                // EF looks up the member by this string, so it must spell the property name
                // exactly as the model maps it.
                ReportPropertyChanging("ID");
                _ID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ID");
            }
        }
        private global::System.Guid _ID;

        /// <summary>
        /// The five catalogue classes from BatteryTypes to BatteryApplications share this shape: a
        /// Guid key and an optional Name.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember()]
        public string Name
        {
            get { return _Name; }
            set
            {
                ReportPropertyChanging("Name");
                // A null Name is accepted because of the true argument; an empty string is stored
                // as it is.
                _Name = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("Name");
            }
        }
        private string _Name;
    }

    /// <summary>Battery norm catalogue.</summary>
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV3", Name = "BatteryNorms")]
    [DataContract(IsReference = true, Namespace = "")]
    [global::System.Serializable()]
    public partial class BatteryNorms : EntityObject
    {
        /// <summary>
        /// The key of a norm entry is what other entities refer to when they point at a norm.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember()]
        public global::System.Guid ID
        {
            get { return _ID; }
            set
            {
                // ReportPropertyChanging and ReportPropertyChanged bracket the assignment, and
                // both must name the same property.
                ReportPropertyChanging("ID");
                _ID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ID");
            }
        }
        private global::System.Guid _ID;

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember()]
        public string Name
        {
            // The getter does nothing but read the field, so it also works on an entity that no
            // context tracks.
            get { return _Name; }
            set
            {
                ReportPropertyChanging("Name");
                // SetValidValue(value, true) only checks for null, so it accepts any length or
                // content of the name.
                _Name = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("Name");
            }
        }
        private string _Name;
    }

    /// <summary>Battery construction catalogue.</summary>
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV3", Name = "BatteryConstructions")]
    [DataContract(IsReference = true, Namespace = "")]
    [global::System.Serializable()]
    public partial class BatteryConstructions : EntityObject
    {
        /// <summary>
        /// ID identifies one construction entry and cannot be null.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember()]
        public global::System.Guid ID
        {
            get { return _ID; }
            set
            {
                ReportPropertyChanging("ID");
                _ID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ID");
            }
        }
        private global::System.Guid _ID;

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember()]
        public string Name
        {
            get { return _Name; }
            set
            {
                // The Changing report comes before the field is written, so any handler it raises
                // can still read the current Name.
                ReportPropertyChanging("Name");
                _Name = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("Name");
            }
        }
        private string _Name;
    }

    /// <summary>Battery grid (plate) construction catalogue.</summary>
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV3", Name = "BatteryFenceConstructions")]
    [DataContract(IsReference = true, Namespace = "")]
    [global::System.Serializable()]
    public partial class BatteryFenceConstructions : EntityObject
    {
        /// <summary>
        /// This uses the same Guid key pattern as the other catalogues.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember()]
        public global::System.Guid ID
        {
            get { return _ID; }
            set
            {
                ReportPropertyChanging("ID");
                _ID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ID");
            }
        }
        private global::System.Guid _ID;

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember()]
        public string Name
        {
            get { return _Name; }
            set
            {
                // If this report were removed, the tracked entity would not be marked as modified
                // and saving would keep the old Name.
                ReportPropertyChanging("Name");
                _Name = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("Name");
            }
        }
        private string _Name;
    }

    /// <summary>Battery application catalogue.</summary>
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV3", Name = "BatteryApplications")]
    [DataContract(IsReference = true, Namespace = "")]
    [global::System.Serializable()]
    public partial class BatteryApplications : EntityObject
    {
        /// <summary>
        /// ID is the key of an application entry.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember()]
        public global::System.Guid ID
        {
            get { return _ID; }
            set
            {
                ReportPropertyChanging("ID");
                _ID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ID");
            }
        }
        private global::System.Guid _ID;

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember()]
        public string Name
        {
            get { return _Name; }
            set
            {
                // The order of ReportPropertyChanging, assignment, then ReportPropertyChanged is
                // the same in every setter of these entities.
                ReportPropertyChanging("Name");
                _Name = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("Name");
            }
        }
        private string _Name;
    }

    /// <summary>One point of a battery's capacity over discharge current curve.</summary>
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV3", Name = "BatterieCapacityCurrentPoints")]
    [DataContract(IsReference = true, Namespace = "")]
    [global::System.Serializable()]
    public partial class BatterieCapacityCurrentPoints : EntityObject
    {
        /// <summary>
        /// Each row is one point of the curve, and its ID identifies that point itself.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember()]
        public global::System.Guid ID
        {
            get { return _ID; }
            set
            {
                ReportPropertyChanging("ID");
                _ID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ID");
            }
        }
        private global::System.Guid _ID;

        /// <summary>
        /// Current is a nullable double, so a point can be stored while its current is still
        /// unknown; IsNullable = true matches this.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember()]
        public global::System.Nullable<global::System.Double> Current
        {
            get { return _Current; }
            set
            {
                ReportPropertyChanging("Current");
                // For a Nullable<double>, SetValidValue returns the value unchanged, null
                // included.
                _Current = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Current");
            }
        }
        /// <summary>
        /// The field starts as null rather than 0, so a missing value stays apart from a real zero
        /// current.
        /// </summary>
        private global::System.Nullable<global::System.Double> _Current;

        /// <summary>
        /// Capacity and Current are independent nullables, so one can be set without the other;
        /// code that reads the curve must handle points where only one is filled.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember()]
        public global::System.Nullable<global::System.Double> Capacity
        {
            get { return _Capacity; }
            set
            {
                ReportPropertyChanging("Capacity");
                // As with Current, no range check happens here, so negative or zero capacities are
                // stored as given.
                _Capacity = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Capacity");
            }
        }
        private global::System.Nullable<global::System.Double> _Capacity;
    }

}
