namespace QuareTix.PV.Contracts.Model
{
    using System;
    using System.ComponentModel;
    using System.Data.EntityClient;
    using System.Data.Objects;
    using System.Data.Objects.DataClasses;
    using System.Runtime.Serialization;
    using System.Xml.Serialization;

    
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="Products_Generator")]
    [Serializable()]
    [DataContractAttribute(IsReference=true, Namespace="")]
    [AlsavexProduct3("b23d3c04-0ec7-48b1-8e3d-5b6161f8e22a")]
    public class Products_Generator : Product, IProduct
    {
        #region Factory Method
        /// <summary>
        /// Create a new Products_Generator object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="createdAt">Initial value of the CreatedAt property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        public static Products_Generator CreateProducts_Generator(global::System.Guid id, global::System.String name, global::System.DateTime createdAt, global::System.DateTime updatedAt)
        {
            Products_Generator products_Generator = new Products_Generator();
            products_Generator.ID = id;
            products_Generator.Name = name;
            products_Generator.CreatedAt = createdAt;
            products_Generator.UpdatedAt = updatedAt;
            return products_Generator;
        }
        #endregion
        #region Primitive Properties
        
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Double> AC_RatedVoltage
        {
            get
            {
                return _AC_RatedVoltage;
            }
            set
            {
                ReportPropertyChanging("AC_RatedVoltage");
                _AC_RatedVoltage = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("AC_RatedVoltage");
            }
        }
        private Nullable<global::System.Double> _AC_RatedVoltage;
        
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Double> AC_RatedPower
        {
            get
            {
                return _AC_RatedPower;
            }
            set
            {
                ReportPropertyChanging("AC_RatedPower");
                _AC_RatedPower = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("AC_RatedPower");
            }
        }
        private Nullable<global::System.Double> _AC_RatedPower;
        
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Double> AC_MaxPower
        {
            get
            {
                return _AC_MaxPower;
            }
            set
            {
                ReportPropertyChanging("AC_MaxPower");
                _AC_MaxPower = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("AC_MaxPower");
            }
        }
        private Nullable<global::System.Double> _AC_MaxPower;
        
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Double> AC_RatedCurrent
        {
            get
            {
                return _AC_RatedCurrent;
            }
            set
            {
                ReportPropertyChanging("AC_RatedCurrent");
                _AC_RatedCurrent = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("AC_RatedCurrent");
            }
        }
        private Nullable<global::System.Double> _AC_RatedCurrent;
        
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Int32> NumberOfPhases
        {
            get
            {
                return _NumberOfPhases;
            }
            set
            {
                ReportPropertyChanging("NumberOfPhases");
                _NumberOfPhases = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("NumberOfPhases");
            }
        }
        private Nullable<global::System.Int32> _NumberOfPhases;
        #endregion
        
        #region Navigation Properties
        
        [XmlIgnoreAttribute()]
        [SoapIgnoreAttribute()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_GeneratorFuelConsumptions_Generator", "GeneratorFuelConsumptions")]
        public EntityCollection<GeneratorFuelConsumptions> GeneratorFuelConsumptions
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<GeneratorFuelConsumptions>("QuareTix.DB.PV3.FK_GeneratorFuelConsumptions_Generator", "GeneratorFuelConsumptions");
            }
            set
            {
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<GeneratorFuelConsumptions>("QuareTix.DB.PV3.FK_GeneratorFuelConsumptions_Generator", "GeneratorFuelConsumptions", value);
                }
            }
        }
        
        [XmlIgnoreAttribute()]
        [SoapIgnoreAttribute()]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "Products_GeneratorFuels", "Fuels")]
        public Fuels Fuels
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Fuels>("QuareTix.DB.PV3.Products_GeneratorFuels", "Fuels").Value;
            }
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Fuels>("QuareTix.DB.PV3.Products_GeneratorFuels", "Fuels").Value = value;
            }
        }
        
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<Fuels> FuelsReference
        {
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Fuels>("QuareTix.DB.PV3.Products_GeneratorFuels", "Fuels");
            }
            set
            {
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Fuels>("QuareTix.DB.PV3.Products_GeneratorFuels", "Fuels", value);
                }
            }
        }

        #endregion
        
        public string _Fuels { get { Fuels fuels = this.Fuels; return fuels != null ? fuels.Name : null; } }
    }
}
