/*
 * Maps three entity types of the QuareTix.DB.PV3 model onto Entity Framework EntityObject classes,
 * so an object context can track their rows and WCF data contracts can carry them. Each scalar
 * property keeps its value in a private backing field and wraps each write to that field in
 * ReportPropertyChanging and ReportPropertyChanged, which is how the change tracker learns which
 * columns changed. Each navigation property reaches its related entity through the
 * RelationshipManager by association and role name, so the entity holds no field for it. The
 * static Create methods set the non-nullable members in one call. InvMPP is partial, and its
 * Equals override compares the four measurement properties declared here.
 */
namespace QuareTix.PV.Contracts.Model
{
    using System;
    using System.ComponentModel;
    using System.Data.Objects.DataClasses;
    using System.Runtime.Serialization;
    using System.Xml.Serialization;
    
    [Serializable]
    [DataContract(IsReference=true, Namespace="")]
    [AlsavexProduct3("fafceb7c-151a-45cb-a9c1-ea95565b0c42")]
    [EdmEntityType(NamespaceName="QuareTix.DB.PV3", Name="InvMPP")]
    public partial class InvMPP : EntityObject
    {
        #region Factory Method
    
        /// <summary>
        /// Create a new InvMPP object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        public static InvMPP CreateInvMPP(global::System.Guid id)
        {
            // Sets only the key; the four measurements and Postion stay null, and the grid
            // connection reference stays empty until assigned. Example: CreateInvMPP(g) yields a
            // tracker that Equals any other tracker whose four measurements are also all unset,
            // whatever its key.
            InvMPP invMPP = new InvMPP();
            invMPP.ID = id;
            return invMPP;
        }

        #endregion

        #region Primitive Properties
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=true, IsNullable=false)]
        [DataMember()]
        public global::System.Guid ID
        {
            get
            {
                return _ID;
            }
            set
            {
                // Assigning the same key again returns without notifying, so rebinding an
                // unchanged ID is harmless. A different key on an entity the context already
                // tracks is refused by the change tracker inside ReportPropertyChanging.
                if (_ID != value)
                {
                    // Changing must be reported before the field write and Changed after it,
                    // because the tracker reads the old value when it is told about the change.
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
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Nullable<double> MaxCurrentPerMPP_Tracker
        {
            get
            {
                return _MaxCurrentPerMPP_Tracker;
            }
            set
            {
                // Unlike ID, there is no equality check here, so assigning the value the property
                // already holds still raises both notifications and can flag the column as
                // modified.
                ReportPropertyChanging("MaxCurrentPerMPP_Tracker");
                // For a nullable double, SetValidValue returns its argument unchanged, so null is
                // stored as null and no range check applies; negative or NaN values are kept as
                // given.
                _MaxCurrentPerMPP_Tracker = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("MaxCurrentPerMPP_Tracker");
            }
        }
        private global::System.Nullable<double> _MaxCurrentPerMPP_Tracker;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Nullable<double> MaxPowerPerMPP_Tracker
        {
            get
            {
                return _MaxPowerPerMPP_Tracker;
            }
            set
            {
                ReportPropertyChanging("MaxPowerPerMPP_Tracker");
                _MaxPowerPerMPP_Tracker = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("MaxPowerPerMPP_Tracker");
            }
        }
        private global::System.Nullable<double> _MaxPowerPerMPP_Tracker;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Nullable<double> U_MPP_Min
        {
            get
            {
                return _U_MPP_Min;
            }
            set
            {
                // Nothing here keeps U_MPP_Min at or below U_MPP_Max; each bound is set and
                // tracked on its own.
                ReportPropertyChanging("U_MPP_Min");
                _U_MPP_Min = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("U_MPP_Min");
            }
        }
        private global::System.Nullable<double> _U_MPP_Min;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Nullable<double> U_MPP_Max
        {
            get
            {
                return _U_MPP_Max;
            }
            set
            {
                ReportPropertyChanging("U_MPP_Max");
                _U_MPP_Max = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("U_MPP_Max");
            }
        }
        private global::System.Nullable<double> _U_MPP_Max;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public global::System.Nullable<int> Postion
        {
            get
            {
                return _Postion;
            }
            set
            {
                // Postion is stored and change-tracked like the measurements but is left out of
                // the Equals override, so two trackers at different positions with the same four
                // ratings compare equal.
                ReportPropertyChanging("Postion");
                _Postion = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Postion");
            }
        }
        private global::System.Nullable<int> _Postion;

        #endregion

        #region Navigation Properties
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnore]
        [SoapIgnore]
        [DataMember()]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_InvMpp_PVInvGridConns", "Products_PVInvGridConns")]
        public Products_PVInvGridConn Products_PVInvGridConns
        {
            get
            {
                // Looks up the reference by the fully qualified association name plus the target
                // role. Both strings must agree with the EdmRelationshipNavigationProperty
                // attribute above, or the lookup fails at run time. Value is null while no grid
                // connection is attached to this tracker.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVInvGridConn>("QuareTix.DB.PV3.FK_InvMpp_PVInvGridConns", "Products_PVInvGridConns").Value;
            }
            // Assigning Value sets this end of the relationship, and assigning null removes the
            // link between this tracker and its grid connection.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVInvGridConn>("QuareTix.DB.PV3.FK_InvMpp_PVInvGridConns", "Products_PVInvGridConns").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMember()]
        public EntityReference<Products_PVInvGridConn> Products_PVInvGridConnsReference
        {
            get
            {
                // Returns the EntityReference rather than the related object, so callers can check
                // IsLoaded, call Load or read the related key without having the grid connection
                // itself.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVInvGridConn>("QuareTix.DB.PV3.FK_InvMpp_PVInvGridConns", "Products_PVInvGridConns");
            }
            set
            {
                // A null reference object is ignored rather than clearing the relationship, so a
                // deserializer writing null leaves the existing reference in place; a non-null one
                // is installed as this entity's reference for the association.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Products_PVInvGridConn>("QuareTix.DB.PV3.FK_InvMpp_PVInvGridConns", "Products_PVInvGridConns", value);
                }
            }
        }

        #endregion
    }

    /// <summary>
    /// Holds a company Name with its UpdatedAt time, tied to a Company and to a Country through two
    /// separate associations. It is not partial and overrides no equality, so instances compare by
    /// reference.
    /// </summary>
    [Serializable]
    [DataContract(IsReference=true, Namespace="")]
    [EdmEntityType(NamespaceName="QuareTix.DB.PV3", Name="LocalizedCompanyName")]
    public class LocalizedCompanyName : EntityObject
    {
        #region Factory Method
    
        /// <summary>
        /// Create a new LocalizedCompanyName object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        public static LocalizedCompanyName CreateLocalizedCompanyName(global::System.Guid id, global::System.String name, global::System.DateTime updatedAt)
        {
            // Takes all three non-nullable members so that no required column is left unset, but
            // the Company and Country references still have to be assigned afterwards. A null name
            // throws from the Name setter before the object is returned.
            LocalizedCompanyName localizedCompanyName = new LocalizedCompanyName();
            localizedCompanyName.ID = id;
            localizedCompanyName.Name = name;
            localizedCompanyName.UpdatedAt = updatedAt;
            return localizedCompanyName;
        }

        #endregion

        #region Primitive Properties
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=true, IsNullable=false)]
        [DataMember()]
        public global::System.Guid ID
        {
            get
            {
                return _ID;
            }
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
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=false)]
        [DataMember()]
        public global::System.String Name
        {
            get
            {
                return _Name;
            }
            set
            {
                ReportPropertyChanging("Name");
                // The false argument marks the column as non-nullable, so SetValidValue throws a
                // ConstraintException when given null.
                _Name = StructuralObject.SetValidValue(value, false);
                ReportPropertyChanged("Name");
            }
        }
        private global::System.String _Name;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=false)]
        [DataMember()]
        public global::System.DateTime UpdatedAt
        {
            get
            {
                return _UpdatedAt;
            }
            set
            {
                ReportPropertyChanging("UpdatedAt");
                // DateTime has no null state, so an instance built with new rather than the
                // factory keeps DateTime.MinValue here until it is assigned.
                _UpdatedAt = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("UpdatedAt");
            }
        }
        private global::System.DateTime _UpdatedAt;

        #endregion

        #region Navigation Properties
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnore]
        [SoapIgnore]
        [DataMember()]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_LocalizedCompanyNames_Companies", "Companies")]
        public Company Companies
        {
            get
            {
                // The role string and the association name must stay in step with the attribute
                // above, just as for the InvMPP grid connection.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Company>("QuareTix.DB.PV3.FK_LocalizedCompanyNames_Companies", "Companies").Value;
            }
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Company>("QuareTix.DB.PV3.FK_LocalizedCompanyNames_Companies", "Companies").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMember()]
        public EntityReference<Company> CompaniesReference
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Company>("QuareTix.DB.PV3.FK_LocalizedCompanyNames_Companies", "Companies");
            }
            set
            {
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Company>("QuareTix.DB.PV3.FK_LocalizedCompanyNames_Companies", "Companies", value);
                }
            }
        }
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnore]
        [SoapIgnore]
        [DataMember()]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_LocalizedCompanyNames_Countries", "Countries")]
        public Country Countries
        {
            get
            {
                // The role name Countries also appears on LocalizedProductName, but the
                // association differs, so each class reaches its Country through its own
                // relationship.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_LocalizedCompanyNames_Countries", "Countries").Value;
            }
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_LocalizedCompanyNames_Countries", "Countries").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMember()]
        public EntityReference<Country> CountriesReference
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_LocalizedCompanyNames_Countries", "Countries");
            }
            set
            {
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Country>("QuareTix.DB.PV3.FK_LocalizedCompanyNames_Countries", "Countries", value);
                }
            }
        }

        #endregion
    }

    /// <summary>
    /// Mirrors LocalizedCompanyName, with the Company association replaced by one to Product: a
    /// Name and UpdatedAt pair linked to a Product and a Country.
    /// </summary>
    [Serializable]
    [DataContract(IsReference=true, Namespace="")]
    [EdmEntityType(NamespaceName="QuareTix.DB.PV3", Name="LocalizedProductName")]
    public class LocalizedProductName : EntityObject
    {
        #region Factory Method
    
        /// <summary>
        /// Create a new LocalizedProductName object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        public static LocalizedProductName CreateLocalizedProductName(global::System.Guid id, global::System.String name, global::System.DateTime updatedAt)
        {
            // Example: calling the factory with a key, a name and a time yields an entity with all
            // three required columns set and both the Product and Country references empty until
            // assigned.
            LocalizedProductName localizedProductName = new LocalizedProductName();
            localizedProductName.ID = id;
            localizedProductName.Name = name;
            localizedProductName.UpdatedAt = updatedAt;
            return localizedProductName;
        }

        #endregion

        #region Primitive Properties
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=true, IsNullable=false)]
        [DataMember()]
        public global::System.Guid ID
        {
            get
            {
                return _ID;
            }
            set
            {
                // As in the other entities, the inequality guard keeps a repeated key assignment
                // from raising notifications.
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
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=false)]
        [DataMember()]
        public global::System.String Name
        {
            get
            {
                return _Name;
            }
            set
            {
                ReportPropertyChanging("Name");
                // Null is rejected here as for LocalizedCompanyName.Name, so the factory fails on
                // a null name before returning.
                _Name = StructuralObject.SetValidValue(value, false);
                ReportPropertyChanged("Name");
            }
        }
        private global::System.String _Name;
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty=false, IsNullable=false)]
        [DataMember()]
        public global::System.DateTime UpdatedAt
        {
            get
            {
                return _UpdatedAt;
            }
            set
            {
                ReportPropertyChanging("UpdatedAt");
                // Nothing here stamps the time automatically; UpdatedAt changes only when a caller
                // assigns it.
                _UpdatedAt = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("UpdatedAt");
            }
        }
        private global::System.DateTime _UpdatedAt;

        #endregion

        #region Navigation Properties
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnore]
        [SoapIgnore]
        [DataMember()]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_LocalizedProductNames_Countries", "Countries")]
        public Country Countries
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_LocalizedProductNames_Countries", "Countries").Value;
            }
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_LocalizedProductNames_Countries", "Countries").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMember()]
        public EntityReference<Country> CountriesReference
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Country>("QuareTix.DB.PV3.FK_LocalizedProductNames_Countries", "Countries");
            }
            set
            {
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Country>("QuareTix.DB.PV3.FK_LocalizedProductNames_Countries", "Countries", value);
                }
            }
        }
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnore]
        [SoapIgnore]
        [DataMember()]
        [EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_LocalizedProductNames_Products", "Products")]
        public Product Products
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Product>("QuareTix.DB.PV3.FK_LocalizedProductNames_Products", "Products").Value;
            }
            // Setting Value to another Product moves this name to that product, and null removes
            // the link.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Product>("QuareTix.DB.PV3.FK_LocalizedProductNames_Products", "Products").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMember()]
        public EntityReference<Product> ProductsReference
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Product>("QuareTix.DB.PV3.FK_LocalizedProductNames_Products", "Products");
            }
            set
            {
                // Same rule as the other reference setters: null leaves the current reference
                // untouched.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Product>("QuareTix.DB.PV3.FK_LocalizedProductNames_Products", "Products", value);
                }
            }
        }

        #endregion
    }
}
