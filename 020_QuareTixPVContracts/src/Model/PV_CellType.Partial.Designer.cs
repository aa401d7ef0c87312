using System;
using System.Data.Objects.DataClasses;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace QuareTix.PV.Contracts.Model
{
    [Serializable()]
    [DataContract(IsReference=true, Namespace="")]
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="PV_CellType")]
    public partial class PV_CellType : EntityObject
    {
        #region Factory Method
        
        /// <summary>
        /// Create a new PV_CellType object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="cellType">Initial value of the CellType property.</param>
        /// <param name="position">Initial value of the Position property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        public static PV_CellType CreatePV_CellType(global::System.Guid id, global::System.String cellType, global::System.Int32 position, global::System.DateTime updatedAt)
        {
            PV_CellType pV_CellType = new PV_CellType();
            pV_CellType.ID = id;
            pV_CellType.CellType = cellType;
            pV_CellType.Position = position;
            pV_CellType.UpdatedAt = updatedAt;
            return pV_CellType;
        }
        #endregion
    
    
        #region Primitive Properties
    
        global::System.Guid _ID;
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [DataMember()]
        [EdmScalarPropertyAttribute(EntityKeyProperty = true, IsNullable = false)]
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
                    this.ReportPropertyChanging("ID");
                    _ID = StructuralObject.SetValidValue(value);
                    this.ReportPropertyChanged("ID");
                }
            }
        }
    
        global::System.String _CellType;
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = false)]
        [DataMember()]
        public global::System.String CellType
        {
            get
            {
                return _CellType;
            }
            set
            {
                this.ReportPropertyChanging("CellType");
                _CellType = StructuralObject.SetValidValue(value, false);
                this.ReportPropertyChanged("CellType");
            }
        }
    
        global::System.Int32 _Position;
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [DataMember()]
        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = false)]
        public global::System.Int32 Position
        {
            get
            {
                return _Position;
            }
            set
            {
                this.ReportPropertyChanging("Position");
                _Position = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Position");
            }
        }
    
        global::System.DateTime _UpdatedAt;
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = false)]
        [DataMember()]
        public global::System.DateTime UpdatedAt
        {
            get
            {
                return _UpdatedAt;
            }
            set
            {
                this.ReportPropertyChanging("UpdatedAt");
                _UpdatedAt = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("UpdatedAt");
            }
        }

        #endregion

        #region Navigation Properties
    
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_PVModules_CellType", "Products_PVModules")]
        public EntityCollection<Products_PVModule> Products_PVModules
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<Products_PVModule>("QuareTix.DB.PV3.FK_PVModules_CellType", "Products_PVModules");
            }
            set
            {
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<Products_PVModule>("QuareTix.DB.PV3.FK_PVModules_CellType", "Products_PVModules", value);
                }
            }
        }

        #endregion

    }
}
