/*
 * Defines the Company entity for the Entity Framework object layer: a change-tracked record keyed
 * by a Guid, with name, description, audit timestamps and users, and two related collections of
 * localized names and products. Each scalar setter writes its field between ReportPropertyChanging
 * and ReportPropertyChanged so the owning ObjectContext can track the edit. It passes the value
 * through StructuralObject.SetValidValue, which enforces the nullability declared in the mapping
 * attributes. Navigation collections have no backing fields and come from the RelationshipManager
 * on each access. The class is also a WCF data contract, so the same object travels over service
 * calls.
 */
using System;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using HiddenStrings;
using System.Runtime.CompilerServices;
namespace QuareTix.PV.Contracts.Model
{
    /// <summary>
    /// Binds the class to the Company type in the conceptual model; the namespace and name must
    /// match that model or the object layer cannot map it. IsReference = true on the data contract
    /// keeps object identity, so a company reached again through its products is written once as a
    /// reference instead of looping.
    /// </summary>
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV3", Name = "Company")]
    [DataContract(IsReference = true, Namespace = "")]
    [Serializable]
    public class Company : EntityObject, IDBCompany
    {
        #region FactoryMethods
        /// <summary>
        ///     Create a new Company object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        /// <param name="createdAt">Initial value of the CreatedAt property.</param>
        /// <param name="createdBy">Initial value of the CreatedBy property.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Company CreateCompany(Guid id, string name, DateTime updatedAt, DateTime createdAt, string createdBy)
        {
            // The object initializer runs after the parameterless constructor, so
            // StartupHook.Initialize happens first, and each assignment then goes through its
            // setter. Passing null for name or createdBy makes SetValidValue throw a
            // ConstraintException. Nullable properties such as Description, ShortName and Version
            // stay null. If id is Guid.Empty, the ID setter sees no difference from the default
            // field and reports nothing.
            return new Company
            { ID = id, Name = name, UpdatedAt = updatedAt, CreatedAt = createdAt, CreatedBy = createdBy };
        }
        #endregion
        #region Primitive Properties
        /// <summary>
        /// ID is the entity key. Unlike the other setters, this one compares first, so assigning
        /// the current key again raises no change notifications.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember]
        public Guid ID
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _id;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                if (_id != value)
                {
                    // Changing must be reported before the field is written and Changed after, so
                    // the tracker can capture the original value first; swapping them would record
                    // the new value as the original.
                    this.ReportPropertyChanging(HiddenStringTable.Get(32906));
                    _id = StructuralObject.SetValidValue(value);
                    this.ReportPropertyChanged(HiddenStringTable.Get(32914));
                }
            }
        }
        private global::System.Guid _id;
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public Nullable<bool> IsUserDefined
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _isUserDefined;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                // No equality check here: assigning the value already held still sends both
                // notifications.
                this.ReportPropertyChanging(HiddenStringTable.Get(32922));
                _isUserDefined = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(HiddenStringTable.Get(32952));
            }
        }
        private global::System.Nullable<global::System.Boolean> _isUserDefined;
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public Nullable<int> Version
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _version;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging(HiddenStringTable.Get(32982));
                _version = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(HiddenStringTable.Get(33000));
            }
        }
        private global::System.Nullable<global::System.Int32> _version;
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        [DataMember]
        public string Name
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _name;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging(HiddenStringTable.Get(33018));
                // The false argument marks the string as non-nullable. A null value throws
                // ConstraintException after the changing notification has already been sent but
                // before the field is written. An empty string is accepted.
                _name = StructuralObject.SetValidValue(value, false);
                this.ReportPropertyChanged(HiddenStringTable.Get(33030));
            }
        }
        private global::System.String _name;
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public string Description
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _description;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging(HiddenStringTable.Get(33042));
                // true permits null, in step with IsNullable = true on the attribute above; change
                // both together if the column's nullability changes.
                _description = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged(HiddenStringTable.Get(33068));
            }
        }
        private global::System.String _description;
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        [DataMember]
        public DateTime UpdatedAt
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _updatedAt;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging(HiddenStringTable.Get(33094));
                // The DateTime is stored as given, with no conversion of its Kind and no range
                // check.
                _updatedAt = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(HiddenStringTable.Get(33116));
            }
        }
        private global::System.DateTime _updatedAt;
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        [DataMember]
        public DateTime CreatedAt
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _createdAt;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                // A Company made with new and never assigned here keeps DateTime.MinValue, which
                // still counts as non-null; CreateCompany avoids that by requiring the value.
                this.ReportPropertyChanging(HiddenStringTable.Get(33138));
                _createdAt = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(HiddenStringTable.Get(33160));
            }
        }
        private global::System.DateTime _createdAt;
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public string ShortName
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _shortName;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging(HiddenStringTable.Get(33182));
                _shortName = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged(HiddenStringTable.Get(33204));
            }
        }
        private global::System.String _shortName;
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public string Webseite
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _webseite;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging(HiddenStringTable.Get(33226));
                _webseite = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged(HiddenStringTable.Get(33246));
            }
        }
        private global::System.String _webseite;
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public string UpdatedBy
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _updatedBy;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging(HiddenStringTable.Get(33266));
                // UpdatedBy is nullable, so a record that was never edited can leave it null,
                // while CreatedBy below rejects null like Name.
                _updatedBy = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged(HiddenStringTable.Get(33288));
            }
        }
        private global::System.String _updatedBy;
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        [DataMember]
        public string CreatedBy
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _createdBy;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging(HiddenStringTable.Get(33310));
                _createdBy = StructuralObject.SetValidValue(value, false);
                this.ReportPropertyChanged(HiddenStringTable.Get(33332));
            }
        }
        private global::System.String _createdBy;
        #endregion
        #region Navigation Properties
        /// <summary>
        /// SoapIgnore and XmlIgnore keep the collection out of SOAP and XmlSerializer output, while
        /// DataMember still includes it in data-contract serialization.
        /// </summary>
        [SoapIgnore]
        [XmlIgnore]
        [DataMember]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_LocalizedCompanyNames_Companies", "LocalizedCompanyNames")]
        public EntityCollection<LocalizedCompanyName> LocalizedCompanyNames
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Each get asks the RelationshipManager for the collection bound to this
                // relationship and end. Nothing is cached in the object, and whether the
                // collection holds rows depends on what the context has loaded.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<LocalizedCompanyName>(HiddenStringTable.Get(33354), HiddenStringTable.Get(33470));
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                // A null assignment is ignored, so setting the property to null never clears the
                // relationship. A non-null collection is passed to InitializeRelatedCollection,
                // which lets a deserializer attach the collection it built.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<LocalizedCompanyName>(HiddenStringTable.Get(33516), HiddenStringTable.Get(33632), value);
                }
            }
        }
        [SoapIgnore]
        [XmlIgnore]
        [DataMember]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_Products_CompanyID", "Products")]
        public EntityCollection<Product> Products
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Same pattern as LocalizedCompanyNames, for the products that reference this
                // company.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<Product>(HiddenStringTable.Get(33678), HiddenStringTable.Get(33768));
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                // As above, null is silently ignored, and only a non-null collection is attached.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<Product>(HiddenStringTable.Get(33788), HiddenStringTable.Get(33878), value);
                }
            }
        }
        #endregion
        [MethodImpl(MethodImplOptions.NoInlining)]
        public override string ToString()
        {
            // Returns Name, which is null on a Company created with new and not yet named, so
            // display code must allow null.
            return Name;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public object GetObject()
        {
            // Returns this same instance typed as object, not a copy.
            return ((object)(this));
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Company() => ObfuscatorRuntime.StartupHook.Initialize();
    }
}
