using System;
using System.ComponentModel;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace QuareTix.PV.Contracts.Model
{
    #region Entities
    
    /// <summary>
    /// No Metadata Documentation available.
    /// </summary>
    [Serializable()]
    [DataContractAttribute(IsReference=true, Namespace="")]
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="NotAvailableProduct")]
    public class NotAvailableProduct : EntityObject
    {
        #region Factory Method
        
        /// <summary>
        /// Create a new NotAvailableProduct object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        /// <param name="userdefined">Initial value of the Userdefined property.</param>
        public static NotAvailableProduct CreateNotAvailableProduct(global::System.Guid id, global::System.DateTime updatedAt, global::System.Boolean userdefined)
        {
            NotAvailableProduct notAvailableProduct = new NotAvailableProduct();
            notAvailableProduct.ID = id;
            notAvailableProduct.UpdatedAt = updatedAt;
            notAvailableProduct.Userdefined = userdefined;
            return notAvailableProduct;
        }

        #endregion
        #region Simple Properties
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [DataMemberAttribute()]
        [EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        public global::System.Guid ID
        {
            get
            {
                return _id;
            }
            set
            {
                if (_id != value)
                {
                    ReportPropertyChanging("ID");
                    _id = StructuralObject.SetValidValue(value);
                    ReportPropertyChanged("ID");
                }
            }
        }
        private global::System.Guid _id;
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [DataMemberAttribute()]
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        public global::System.DateTime UpdatedAt
        {
            get
            {
                return _updatedAt;
            }
            set
            {
                ReportPropertyChanging("UpdatedAt");
                _updatedAt = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("UpdatedAt");
            }
        }
        private global::System.DateTime _updatedAt;
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [DataMemberAttribute()]
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        public global::System.Boolean Userdefined
        {
            get
            {
                return _userdefined;
            }
            set
            {
                ReportPropertyChanging("Userdefined");
                _userdefined = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Userdefined");
            }
        }
        private global::System.Boolean _userdefined;

        #endregion
        #region Navigation Properties
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnoreAttribute()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_NotAvailableProducts_Countries", "Countries")]
        public global::QuareTix.PV.Contracts.Model.Country Countries
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Country>("QuareTix.DB.PV3.FK_NotAvailableProducts_Countries", "Countries").Value;
            }
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Country>("QuareTix.DB.PV3.FK_NotAvailableProducts_Countries", "Countries").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<global::QuareTix.PV.Contracts.Model.Country> CountriesReference
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Country>("QuareTix.DB.PV3.FK_NotAvailableProducts_Countries", "Countries");
            }
            set
            {
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<global::QuareTix.PV.Contracts.Model.Country>("QuareTix.DB.PV3.FK_NotAvailableProducts_Countries", "Countries", value);
                }
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnoreAttribute()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_NotAvailableProducts_Products", "Products")]
        public global::QuareTix.PV.Contracts.Model.Product Products
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Product>("QuareTix.DB.PV3.FK_NotAvailableProducts_Products", "Products").Value;
            }
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Product>("QuareTix.DB.PV3.FK_NotAvailableProducts_Products", "Products").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<global::QuareTix.PV.Contracts.Model.Product> ProductsReference
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<global::QuareTix.PV.Contracts.Model.Product>("QuareTix.DB.PV3.FK_NotAvailableProducts_Products", "Products");
            }
            set
            {
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<global::QuareTix.PV.Contracts.Model.Product>("QuareTix.DB.PV3.FK_NotAvailableProducts_Products", "Products", value);
                }
            }
        }

        #endregion
    }
    /// <summary>
    /// No Metadata Documentation available.
    /// </summary>
    [Serializable()]
    [DataContractAttribute(IsReference=true, Namespace="")]
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="PrimaryEnergyUnits")]
    public class PrimaryEnergyUnits : EntityObject
    {
        #region Factory Method
        
        /// <summary>
        /// Create a new PrimaryEnergyUnits object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        public static PrimaryEnergyUnits CreatePrimaryEnergyUnits(global::System.Guid id, global::System.String name, global::System.DateTime updatedAt)
        {
            PrimaryEnergyUnits primaryEnergyUnits = new PrimaryEnergyUnits();
            primaryEnergyUnits.ID = id;
            primaryEnergyUnits.Name = name;
            primaryEnergyUnits.UpdatedAt = updatedAt;
            return primaryEnergyUnits;
        }

        #endregion
        #region Simple Properties
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [DataMemberAttribute()]
        [EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        public global::System.Guid ID
        {
            get
            {
                return _id;
            }
            set
            {
                if (_id != value)
                {
                    ReportPropertyChanging("ID");
                    _id = StructuralObject.SetValidValue(value);
                    ReportPropertyChanged("ID");
                }
            }
        }
        private global::System.Guid _id;
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [DataMemberAttribute()]
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        public global::System.String Name
        {
            get
            {
                return _name;
            }
            set
            {
                ReportPropertyChanging("Name");
                _name = StructuralObject.SetValidValue(value, false);
                ReportPropertyChanged("Name");
            }
        }
        private global::System.String _name;
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [DataMemberAttribute()]
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        public global::System.DateTime UpdatedAt
        {
            get
            {
                return _updatedAt;
            }
            set
            {
                ReportPropertyChanging("UpdatedAt");
                _updatedAt = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("UpdatedAt");
            }
        }
        private global::System.DateTime _updatedAt;

        #endregion
        #region Navigation Properties
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnoreAttribute()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_Fuels_PrimaryEnergyUnits", "Fuels")]
        public EntityCollection<global::QuareTix.PV.Contracts.Model.Fuels> Fuels
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<global::QuareTix.PV.Contracts.Model.Fuels>("QuareTix.DB.PV3.FK_Fuels_PrimaryEnergyUnits", "Fuels");
            }
            set
            {
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<global::QuareTix.PV.Contracts.Model.Fuels>("QuareTix.DB.PV3.FK_Fuels_PrimaryEnergyUnits", "Fuels", value);
                }
            }
        }

        #endregion
    }
    #endregion
    
}
