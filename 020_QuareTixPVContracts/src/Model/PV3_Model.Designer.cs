namespace QuareTix.PV.Contracts.Model
{
    #region Entities
    
    /// <summary>
    /// No Metadata Documentation available.
    /// </summary>
    [global::System.Runtime.Serialization.DataContractAttribute(IsReference=true, Namespace="")]
    [global::System.Serializable()]
    [global::System.Data.Objects.DataClasses.EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="ExclusiveAvailableProduct")]
    public partial class ExclusiveAvailableProduct : global::System.Data.Objects.DataClasses.EntityObject
    {
        /// <summary>
        /// Create a new ExclusiveAvailableProduct object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        /// <param name="userdefined">Initial value of the Userdefined property.</param>
        public static ExclusiveAvailableProduct CreateExclusiveAvailableProduct(global::System.Guid id, global::System.DateTime updatedAt, bool userdefined)
        {
            return new ExclusiveAvailableProduct
 {
                ID = id,
                UpdatedAt = updatedAt,
                Userdefined = userdefined,
            }

;
        }
        /// <summary>
        /// Primitive Property ID
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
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
                    IDChanging(value);
                    ReportPropertyChanging("ID");
                    _ID = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                    ReportPropertyChanged("ID");
                    IDChanged();
                }
            }
        }
        private global::System.Guid _ID;
        partial void IDChanging(global::System.Guid value);
        partial void IDChanged();

        /// <summary>
        /// Primitive Property UpdatedAt
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public global::System.DateTime UpdatedAt
        {
            get
            {
                return _UpdatedAt;
            }
            set
            {
                UpdatedAtChanging(value);
                ReportPropertyChanging("UpdatedAt");
                _UpdatedAt = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                ReportPropertyChanged("UpdatedAt");
                UpdatedAtChanged();
            }
        }
        private global::System.DateTime _UpdatedAt;
        partial void UpdatedAtChanging(global::System.DateTime value);
        partial void UpdatedAtChanged();

        /// <summary>
        /// Primitive Property Userdefined
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public bool Userdefined
        {
            get
            {
                return _Userdefined;
            }
            set
            {
                UserdefinedChanging(value);
                ReportPropertyChanging("Userdefined");
                _Userdefined = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Userdefined");
                UserdefinedChanged();
            }
        }
        private bool _Userdefined;
        partial void UserdefinedChanging(bool value);
        partial void UserdefinedChanged();

        #region Navigation Properties
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_ExclusiveAvailableProducts_Countries", "Countries")]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        [global::System.Xml.Serialization.SoapIgnoreAttribute()]
        public global::QuareTix.PV.Contracts.Model.Country Countries
        {
            get
            {
                return ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Country>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Countries", "Countries").Value;
            }
            set
            {
                ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Country>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Countries", "Countries").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [global::System.ComponentModel.Browsable(false)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public global::System.Data.Objects.DataClasses.EntityReference<global::QuareTix.PV.Contracts.Model.Country> CountriesReference
        {
            get
            {
                return ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Country>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Countries", "Countries");
            }
            set
            {
                if ((value != null))
                {
                    ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<global::QuareTix.PV.Contracts.Model.Country>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Countries", "Countries", value);
                }
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_ExclusiveAvailableProducts_Products", "Products")]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        [global::System.Xml.Serialization.SoapIgnoreAttribute()]
        public global::QuareTix.PV.Contracts.Model.Product Products
        {
            get
            {
                return ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Product>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Products", "Products").Value;
            }
            set
            {
                ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Product>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Products", "Products").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        [global::System.ComponentModel.Browsable(false)]
        public global::System.Data.Objects.DataClasses.EntityReference<global::QuareTix.PV.Contracts.Model.Product> ProductsReference
        {
            get
            {
                return ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Product>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Products", "Products");
            }
            set
            {
                if ((value != null))
                {
                    ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<global::QuareTix.PV.Contracts.Model.Product>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Products", "Products", value);
                }
            }
        }

        #endregion
    }
    
    /// <summary>
    /// No Metadata Documentation available.
    /// </summary>
    [global::System.Runtime.Serialization.DataContractAttribute(IsReference=true, Namespace="")]
    [global::System.Serializable()]
    [global::System.Data.Objects.DataClasses.EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="Fuels")]
    public partial class Fuels : global::System.Data.Objects.DataClasses.EntityObject
    {
        /// <summary>
        /// Create a new Fuels object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="primaryEnergyUnitsID">Initial value of the PrimaryEnergyUnitsID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        /// <param name="createdAt">Initial value of the CreatedAt property.</param>
        /// <param name="createdBy">Initial value of the CreatedBy property.</param>
        public static Fuels CreateFuels(global::System.Guid id, global::System.Guid primaryEnergyUnitsID, string name, global::System.DateTime updatedAt, global::System.DateTime createdAt, string createdBy)
        {
            return new Fuels
 {
                ID = id,
                PrimaryEnergyUnitsID = primaryEnergyUnitsID,
                Name = name,
                UpdatedAt = updatedAt,
                CreatedAt = createdAt,
                CreatedBy = createdBy,
            }

;
        }
        /// <summary>
        /// Primitive Property ID
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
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
                    IDChanging(value);
                    ReportPropertyChanging("ID");
                    _ID = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                    ReportPropertyChanged("ID");
                    IDChanged();
                }
            }
        }
        private global::System.Guid _ID;
        partial void IDChanging(global::System.Guid value);
        partial void IDChanged();

        /// <summary>
        /// Primitive Property PrimaryEnergyUnitsID
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public global::System.Guid PrimaryEnergyUnitsID
        {
            get
            {
                return _PrimaryEnergyUnitsID;
            }
            set
            {
                PrimaryEnergyUnitsIDChanging(value);
                ReportPropertyChanging("PrimaryEnergyUnitsID");
                _PrimaryEnergyUnitsID = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                ReportPropertyChanged("PrimaryEnergyUnitsID");
                PrimaryEnergyUnitsIDChanged();
            }
        }
        private global::System.Guid _PrimaryEnergyUnitsID;
        partial void PrimaryEnergyUnitsIDChanging(global::System.Guid value);
        partial void PrimaryEnergyUnitsIDChanged();

        /// <summary>
        /// Primitive Property Name
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string Name
        {
            get
            {
                return _Name;
            }
            set
            {
                NameChanging(value);
                ReportPropertyChanging("Name");
                _Name = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, false);
                ReportPropertyChanged("Name");
                NameChanged();
            }
        }
        private string _Name;
        partial void NameChanging(string value);
        partial void NameChanged();

        /// <summary>
        /// Primitive Property UpdatedAt
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public global::System.DateTime UpdatedAt
        {
            get
            {
                return _UpdatedAt;
            }
            set
            {
                UpdatedAtChanging(value);
                ReportPropertyChanging("UpdatedAt");
                _UpdatedAt = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                ReportPropertyChanged("UpdatedAt");
                UpdatedAtChanged();
            }
        }
        private global::System.DateTime _UpdatedAt;
        partial void UpdatedAtChanging(global::System.DateTime value);
        partial void UpdatedAtChanged();

        /// <summary>
        /// Primitive Property CreatedAt
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public global::System.DateTime CreatedAt
        {
            get
            {
                return _CreatedAt;
            }
            set
            {
                CreatedAtChanging(value);
                ReportPropertyChanging("CreatedAt");
                _CreatedAt = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                ReportPropertyChanged("CreatedAt");
                CreatedAtChanged();
            }
        }
        private global::System.DateTime _CreatedAt;
        partial void CreatedAtChanging(global::System.DateTime value);
        partial void CreatedAtChanged();

        /// <summary>
        /// Primitive Property Position
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public global::System.Nullable<int> Position
        {
            get
            {
                return _Position;
            }
            set
            {
                PositionChanging(value);
                ReportPropertyChanging("Position");
                _Position = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Position");
                PositionChanged();
            }
        }
        private global::System.Nullable<int> _Position;
        partial void PositionChanging(global::System.Nullable<int> value);
        partial void PositionChanged();

        /// <summary>
        /// Primitive Property IsUserDefined
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public global::System.Nullable<bool> IsUserDefined
        {
            get
            {
                return _IsUserDefined;
            }
            set
            {
                IsUserDefinedChanging(value);
                ReportPropertyChanging("IsUserDefined");
                _IsUserDefined = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                ReportPropertyChanged("IsUserDefined");
                IsUserDefinedChanged();
            }
        }
        private global::System.Nullable<bool> _IsUserDefined;
        partial void IsUserDefinedChanging(global::System.Nullable<bool> value);
        partial void IsUserDefinedChanged();

        /// <summary>
        /// Primitive Property UpdatedBy
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string UpdatedBy
        {
            get
            {
                return _UpdatedBy;
            }
            set
            {
                UpdatedByChanging(value);
                ReportPropertyChanging("UpdatedBy");
                _UpdatedBy = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("UpdatedBy");
                UpdatedByChanged();
            }
        }
        private string _UpdatedBy;
        partial void UpdatedByChanging(string value);
        partial void UpdatedByChanged();

        /// <summary>
        /// Primitive Property CreatedBy
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string CreatedBy
        {
            get
            {
                return _CreatedBy;
            }
            set
            {
                CreatedByChanging(value);
                ReportPropertyChanging("CreatedBy");
                _CreatedBy = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, false);
                ReportPropertyChanged("CreatedBy");
                CreatedByChanged();
            }
        }
        private string _CreatedBy;
        partial void CreatedByChanging(string value);
        partial void CreatedByChanged();

        #region Navigation Properties
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_Fuels_PrimaryEnergyUnits", "PrimaryEnergyUnits")]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        [global::System.Xml.Serialization.SoapIgnoreAttribute()]
        public global::QuareTix.PV.Contracts.Model.PrimaryEnergyUnits PrimaryEnergyUnits
        {
            get
            {
                return ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.PrimaryEnergyUnits>("QuareTix.DB.PV3.FK_Fuels_PrimaryEnergyUnits", "PrimaryEnergyUnits").Value;
            }
            set
            {
                ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.PrimaryEnergyUnits>("QuareTix.DB.PV3.FK_Fuels_PrimaryEnergyUnits", "PrimaryEnergyUnits").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        [global::System.ComponentModel.Browsable(false)]
        public global::System.Data.Objects.DataClasses.EntityReference<global::QuareTix.PV.Contracts.Model.PrimaryEnergyUnits> PrimaryEnergyUnitsReference
        {
            get
            {
                return ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.PrimaryEnergyUnits>("QuareTix.DB.PV3.FK_Fuels_PrimaryEnergyUnits", "PrimaryEnergyUnits");
            }
            set
            {
                if ((value != null))
                {
                    ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<global::QuareTix.PV.Contracts.Model.PrimaryEnergyUnits>("QuareTix.DB.PV3.FK_Fuels_PrimaryEnergyUnits", "PrimaryEnergyUnits", value);
                }
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [global::System.Data.Objects.DataClasses.EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "Products_GeneratorFuels", "Products_Generator")]
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        [global::System.Xml.Serialization.SoapIgnoreAttribute()]
        public global::System.Data.Objects.DataClasses.EntityCollection<global::QuareTix.PV.Contracts.Model.Products_Generator> Products_Generator
        {
            get
            {
                return ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<global::QuareTix.PV.Contracts.Model.Products_Generator>("QuareTix.DB.PV3.Products_GeneratorFuels", "Products_Generator");
            }
            set
            {
                if ((value != null))
                {
                    ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<global::QuareTix.PV.Contracts.Model.Products_Generator>("QuareTix.DB.PV3.Products_GeneratorFuels", "Products_Generator", value);
                }
            }
        }
        
        #endregion
    }

    #endregion

}
