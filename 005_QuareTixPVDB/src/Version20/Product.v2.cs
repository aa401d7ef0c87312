/*
 * Defines the abstract Entity Framework base for stored products: an EntityObject that keeps its
 * scalar columns in private fields and holds its links to a company and a product type in the
 * entity's RelationshipManager. Each scalar setter wraps its assignment in ReportPropertyChanging
 * and ReportPropertyChanged so the object context sees the edit. Each one also passes the value
 * through StructuralObject.SetValidValue, which enforces the column's nullability for strings. The
 * IProduct members Description and _Company route into Name and Company, so edits made through the
 * interface take the same tracking path.
 */
using System;
using System.ComponentModel;
using System.Data.Objects.DataClasses;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.DB.Version20
{
    /// <summary>
    /// Abstract, so every instance is of some subclass. The KnownType entries let the data contract
    /// serializer accept PV_InvGridConn and PV_Module objects where a Product is declared.
    /// IsReference = true writes each object once and refers back to it after that, so cycles
    /// through related entities do not recurse.
    /// </summary>
    [KnownType(typeof(PV_InvGridConn))]
    [DataContract(IsReference = true)]
    [KnownType(typeof(PV_Module))]
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV", Name = "Product")]
    [Serializable]
    public abstract class Product : EntityObject, IProduct
    {
        /// <summary>
        /// Backing field for the entity key. Only the ID setter writes it, and only when the new
        /// value differs.
        /// </summary>
        private Guid _id;
        private int _version;
        private string _name;
        private string _createdBy;
        private DateTime _createdAt;
        private string _updatedBy;
        private DateTime _updatedAt;
        /// <summary>
        /// Nullable flags: null is a stored value for these columns, distinct from false.
        /// </summary>
        private bool? _isUserDefined;
        private string _shortName;
        private bool? _isAvailable;

        /// <summary>
        /// Alias of Name for IProduct. Reads and writes go through Name, so assigning Description
        /// raises Name's change notifications and rejects null just as Name does.
        /// </summary>
        public string Description
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return Name;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                Name = value;
            }
        }

        /// <summary>
        /// Exposes Company through IDBCompany. The setter unwraps the argument with GetObject and
        /// casts with as, so an object that is not a Company sets the link to null instead of
        /// throwing. A null argument throws NullReferenceException at the GetObject call.
        /// </summary>
        public IDBCompany _Company
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return Company;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                Company = value.GetObject() as Company;
            }
        }

        /// <summary>
        /// Returns the entity itself, so code holding only the IProduct interface can reach the
        /// concrete EntityObject, the same way _Company unwraps an IDBCompany.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public object GetObject()
        {
            return this;
        }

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
                // Assigning an equal key does nothing and raises no notifications. The setters
                // below report a change on every assignment, even when the value is unchanged.
                if (_id != value)
                {
                    // The Changing report must come before the field is overwritten so the state
                    // manager can record the original value. The Changed report then marks the
                    // property modified.
                    ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(8308));
                    _id = StructuralObject.SetValidValue(value);
                    ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(8316));
                }
            }
        }

        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        [DataMember]
        public int Version
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _version;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(8324));
                _version = StructuralObject.SetValidValue(value);
                ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(8342));
            }
        }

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
                ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(8360));
                // SetValidValue with false throws a ConstraintException on null before the field
                // is assigned, so Name, and Description through it, can never hold null.
                _name = StructuralObject.SetValidValue(value, false);
                ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(8372));
            }
        }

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
                ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(8384));
                // Same non-null rule as Name, matching IsNullable = false on the attribute.
                _createdBy = StructuralObject.SetValidValue(value, false);
                ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(8406));
            }
        }

        [DataMember]
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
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
                ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(8428));
                _createdAt = StructuralObject.SetValidValue(value);
                ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(8450));
            }
        }

        [DataMember]
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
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
                ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(8472));
                // Passing true permits null here, matching IsNullable = true on the attribute;
                // ShortName below follows the same rule.
                _updatedBy = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(8494));
            }
        }

        [DataMember]
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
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
                ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(8516));
                _updatedAt = StructuralObject.SetValidValue(value);
                ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(8538));
            }
        }

        [DataMember]
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        public bool? IsUserDefined
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _isUserDefined;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(8560));
                _isUserDefined = StructuralObject.SetValidValue(value);
                ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(8590));
            }
        }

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
                ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(8620));
                _shortName = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(8642));
            }
        }

        [DataMember]
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        public bool? IsAvailable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _isAvailable;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(8664));
                _isAvailable = StructuralObject.SetValidValue(value);
                ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(8690));
            }
        }

        /// <summary>
        /// Navigation property over the FK_Products_CompanyID relationship. The getter returns the
        /// related reference's Value, which is null when no company is linked or none has been
        /// loaded. The setter assigns Value, which changes the relationship in the context.
        /// XmlIgnore and SoapIgnore keep it out of XML and SOAP output, while DataMember keeps it
        /// in data-contract serialization.
        /// </summary>
        [DataMember]
        [XmlIgnore]
        [SoapIgnore]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV", "FK_Products_CompanyID", "Company")]
        public Company Company
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Company>(LocalizedStrings.ResourceStrings.GetString(8716), LocalizedStrings.ResourceStrings.GetString(8804)).Value;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Company>(LocalizedStrings.ResourceStrings.GetString(8822), LocalizedStrings.ResourceStrings.GetString(8910)).Value = value;
            }
        }

        /// <summary>
        /// Gives direct access to the EntityReference behind Company, for example to load it or
        /// check whether it is loaded. Browsable(false) hides it from property grids.
        /// </summary>
        [Browsable(false)]
        [DataMember]
        public EntityReference<Company> CompanyReference
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Company>(LocalizedStrings.ResourceStrings.GetString(8928), LocalizedStrings.ResourceStrings.GetString(9016));
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                // A null value is ignored and leaves the existing reference in place. A non-null
                // value is installed with InitializeRelatedReference, so a reference that arrives
                // through data-contract deserialization becomes this entity's Company link.
                if (value != null)
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Company>(LocalizedStrings.ResourceStrings.GetString(9034), LocalizedStrings.ResourceStrings.GetString(9122), value);
                }
            }
        }

        /// <summary>
        /// Same pattern as Company, over FK_Products_ProductTypeID. Assigning null removes the link
        /// but leaves the ProductTyp entity itself alone.
        /// </summary>
        [DataMember]
        [XmlIgnore]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV", "FK_Products_ProductTypeID", "ProductTypes")]
        [SoapIgnore]
        public ProductTyp ProductType
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<ProductTyp>(LocalizedStrings.ResourceStrings.GetString(9140), LocalizedStrings.ResourceStrings.GetString(9236)).Value;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<ProductTyp>(LocalizedStrings.ResourceStrings.GetString(9264), LocalizedStrings.ResourceStrings.GetString(9360)).Value = value;
            }
        }

        [DataMember]
        [Browsable(false)]
        public EntityReference<ProductTyp> ProductTypeReference
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<ProductTyp>(LocalizedStrings.ResourceStrings.GetString(9388), LocalizedStrings.ResourceStrings.GetString(9484));
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                // As with CompanyReference, null is skipped so deserialization cannot wipe an
                // existing reference.
                if (value != null)
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<ProductTyp>(LocalizedStrings.ResourceStrings.GetString(9512), LocalizedStrings.ResourceStrings.GetString(9608), value);
                }
            }
        }
    }
}
