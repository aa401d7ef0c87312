/*
 * Represents one InvEfficiencyPoint entity of the QuareTix.DB.PV3 model as an Entity Framework
 * EntityObject, with a key and the nullable values EtaX and EtaY. It has no scalar owner column;
 * its link to a Products_PVInvGridConn exists only through the
 * FK_InvEfficiencyPoints_PVInvGridConns association held by the relationship manager. Each setter
 * brackets its field write with change reports and partial hooks so tracked instances stay
 * consistent.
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
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="InvEfficiencyPoint")]
    public partial class InvEfficiencyPoint : EntityObject
    {
        #region Factory Method
        
        /// <summary>
        /// Create a new InvEfficiencyPoint object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        public static InvEfficiencyPoint CreateInvEfficiencyPoint(global::System.Guid id)
        {
            // Only the key is required, so the factory takes just the ID; EtaX, EtaY and the
            // inverter link all start empty.
            InvEfficiencyPoint invEfficiencyPoint = new InvEfficiencyPoint();
            invEfficiencyPoint.ID = id;
            return invEfficiencyPoint;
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
                // Comparing first means that assigning the current key again raises no Changing or
                // Changed hooks and no change report.
                if (_ID != value)
                {
                    OnIDChanging(value);
                    ReportPropertyChanging("ID");
                    // The field write sits between the two reports; anything that changes _ID
                    // outside this bracket would go unseen by change tracking.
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
                OnEtaXChanging(value);
                ReportPropertyChanging("EtaX");
                _EtaX = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("EtaX");
                OnEtaXChanged();
            }
        }
        /// <summary>
        /// Nullable field, so a new instance starts with null rather than 0.
        /// </summary>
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
                // Unconditional: every assignment, including one of the current value, runs the
                // hooks and both reports.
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
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_InvEfficiencyPoints_PVInvGridConns", "Products_PVInvGridConns")]
        public Products_PVInvGridConn Products_PVInvGridConns
        {
            // The related grid-connected inverter is reached only through the relationship
            // manager, keyed by association and role strings that must match the
            // EdmRelationshipNavigationProperty attribute.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVInvGridConn>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvGridConns", "Products_PVInvGridConns").Value;
            }
            // Setting the entity moves this point to another inverter; null removes the link.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVInvGridConn>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvGridConns", "Products_PVInvGridConns").Value = value;
            }
        }
        /// <summary>
        /// No Metadata Documentation available.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<Products_PVInvGridConn> Products_PVInvGridConnsReference
        {
            get
            {
                // Exposes the reference object for explicit Load, IsLoaded checks or other
                // EntityReference operations.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Products_PVInvGridConn>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvGridConns", "Products_PVInvGridConns");
            }
            set
            {
                // Passing null does nothing; a non-null reference is bound to this entity through
                // InitializeRelatedReference.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Products_PVInvGridConn>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvGridConns", "Products_PVInvGridConns", value);
                }
            }
        }

        #endregion
    }
}
