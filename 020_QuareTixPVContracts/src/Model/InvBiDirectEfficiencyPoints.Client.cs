/*
 * Represents one InvBiDirectEfficiencyPoints entity of the QuareTix.DB.PV3 model as an Entity
 * Framework EntityObject, carrying a key, a ProductID and the nullable pair EtaX and EtaY. Setters
 * notify the framework before and after each field write and call partial hooks around that, so
 * tracked instances keep an accurate change state. The Products_PVInvBidirectional navigation
 * property and its Reference twin both resolve the FK_InvEfficiencyPoints_PVInvBidirectional
 * association through the relationship manager. Reading or assigning either one therefore affects
 * the same link.
 */
namespace QuareTix.PV.Contracts.Model
{
    using System;
    using System.ComponentModel;
    using System.Data.Objects.DataClasses;
    using System.Runtime.Serialization;
    using System.Xml.Serialization;
    
    
    /// <summary>
    /// No Metadata Documentation available.
    /// </summary>
    [DataContractAttribute(IsReference=true, Namespace="")]
    [Serializable()]
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="InvBiDirectEfficiencyPoints")]
    public partial class InvBiDirectEfficiencyPoints : EntityObject
    {
        #region Factory Method
        
        /// <summary>
        /// Create a new InvBiDirectEfficiencyPoints object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="productID">Initial value of the ProductID property.</param>
        public static InvBiDirectEfficiencyPoints CreateInvBiDirectEfficiencyPoints(global::System.Guid id, global::System.Guid productID)
        {
            // ID is set before ProductID, each through its setter; ProductID is required
            // (IsNullable=false), so the factory takes it alongside the key, while EtaX and EtaY
            // are left null.
            InvBiDirectEfficiencyPoints invBiDirectEfficiencyPoints = new InvBiDirectEfficiencyPoints();
            invBiDirectEfficiencyPoints.ID = id;
            invBiDirectEfficiencyPoints.ProductID = productID;
            return invBiDirectEfficiencyPoints;
        }
        #endregion
        #region Primitive Properties
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        [DataMemberAttribute()]
        public global::System.Guid ID
        {
            get
            {
                return _ID;
            }
            set
            {
                // Equality guard on the key: assigning the current ID again triggers neither the
                // hooks nor the change reports.
                if (_ID != value)
                {
                    // The Changing hook sees the incoming value while the field still holds the
                    // old one, so an implementation can compare the two, or throw to stop the
                    // assignment before anything is reported.
                    OnIDChanging(value);
                    ReportPropertyChanging("ID");
                    _ID = StructuralObject.SetValidValue(value);
                    ReportPropertyChanged("ID");
                    OnIDChanged();
                }
            }
        }
        private global::System.Guid _ID;
        partial void OnIDChanging(global::System.Guid value);
        partial void OnIDChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public global::System.Guid ProductID
        {
            get
            {
                return _ProductID;
            }
            set
            {
                // There is no equality check here, so assigning the same ProductID still goes
                // through the hooks and the change report.
                OnProductIDChanging(value);
                ReportPropertyChanging("ProductID");
                _ProductID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ProductID");
                OnProductIDChanged();
            }
        }
        private global::System.Guid _ProductID;
        partial void OnProductIDChanging(global::System.Guid value);
        partial void OnProductIDChanged();
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Double> EtaX
        {
            get
            {
                return _EtaX;
            }
            set
            {
                // EtaX and EtaY are independent nullable values; setting one neither touches nor
                // checks the other, so a point can hold just one of them.
                OnEtaXChanging(value);
                ReportPropertyChanging("EtaX");
                _EtaX = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("EtaX");
                OnEtaXChanged();
            }
        }
        private Nullable<global::System.Double> _EtaX;
        partial void OnEtaXChanging(Nullable<global::System.Double> value);
        partial void OnEtaXChanged();

        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Double> EtaY
        {
            get
            {
                return _EtaY;
            }
            set
            {
                OnEtaYChanging(value);
                ReportPropertyChanging("EtaY");
                _EtaY = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("EtaY");
                OnEtaYChanged();
            }
        }
        private Nullable<global::System.Double> _EtaY;
        partial void OnEtaYChanging(Nullable<global::System.Double> value);
        partial void OnEtaYChanged();

        #endregion

        #region Navigation Properties
        
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_InvEfficiencyPoints_PVInvBidirectional", "Products_PVInvBidirectional")]
        public Products_PVInvBidirectional Products_PVInvBidirectional
        {
            // The association and role strings here must match the
            // EdmRelationshipNavigationProperty attribute exactly; a mismatch makes the lookup
            // fail at run time.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVInvBidirectional>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvBidirectional", "Products_PVInvBidirectional").Value;
            }
            // Assigning Value changes which inverter this point belongs to; assigning null removes
            // the link.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVInvBidirectional>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvBidirectional", "Products_PVInvBidirectional").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<Products_PVInvBidirectional> Products_PVInvBidirectionalReference
        {
            get
            {
                // Gives callers the EntityReference itself, for example to call Load explicitly or
                // to test IsLoaded before reading Value.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVInvBidirectional>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvBidirectional", "Products_PVInvBidirectional");
            }
            set
            {
                // Null is skipped so the current reference stays; otherwise
                // InitializeRelatedReference binds the supplied reference to this entity's
                // relationship manager.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Products_PVInvBidirectional>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvBidirectional", "Products_PVInvBidirectional", value);
                }
            }
        }

        #endregion
    }
}
