/*
 * Defines the Entity Framework entity for a PV module product, mapped to the Products_PVModule
 * type of the QuareTix.DB.PV3 model, and exposes it through the PV module verification and
 * calculation interfaces. Each mapped scalar is a nullable field behind a setter that runs a
 * partial hook, reports the change to change tracking, stores the value and then runs a second
 * hook. The cell type link lives in the relationship manager rather than in a field, and
 * PV_CellTypeID reads through it whenever a cell type is attached. The remaining interface members
 * are plain in-memory fields without EDM or data-member attributes, so neither the entity mapping
 * nor the data-contract serializer carries them.
 */
using System;
using System.Data.Objects.DataClasses;
using System.Data.EntityClient;
using System.ComponentModel;
using System.Xml.Serialization;
using System.Runtime.Serialization;
using System.Data.Objects;
using QuareTix.PV.ViewModels;
namespace QuareTix.PV.Contracts.Model
{
    [EdmEntityTypeAttribute(NamespaceName = "QuareTix.DB.PV3", Name = "Products_PVModule")]
    [DataContractAttribute(IsReference = true, Namespace = "")]
    [Serializable()]
    [AlsavexProduct3("441CCD2F-407E-4508-829E-5C88B57C7685")]
    public partial class Products_PVModule : Product, IProduct, global::QuareTix.PV.ViewModels.IPvModuleVerificationModel, global::QuareTix.PV.ViewModels.IPvModuleCalculationModel
    {
        #region Factory Method
    
        /// <summary>
        /// Create a new Products_PVModule object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="createdAt">Initial value of the CreatedAt property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        public static Products_PVModule CreateProducts_PVModule(global::System.Guid id, global::System.String name, global::System.DateTime createdAt, global::System.DateTime updatedAt)
        {
            // Builds an entity with only the four non-nullable members set; every nullable scalar
            // below starts as null, the cell type reference starts empty, and the in-memory
            // interface fields start as null. The new object is not attached to any context here,
            // so a caller has to add it before it can be saved.
            Products_PVModule products_PVModule = new Products_PVModule();
            products_PVModule.ID = id;
            products_PVModule.Name = name;
            products_PVModule.CreatedAt = createdAt;
            products_PVModule.UpdatedAt = updatedAt;
            return products_PVModule;
        }

        #endregion
            
        #region Primitive Properties
    
        /// <summary>
        /// Every mapped scalar below follows this pattern. IsNullable=true lets the column hold
        /// NULL, so null is a valid stored state and readers must handle it. The setter order
        /// matters: the Changing hook sees the new value before anything is reported.
        /// ReportPropertyChanging lets the change tracker capture the old value while the field
        /// still holds it. ReportPropertyChanged comes after the write, so listeners read the new
        /// value.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> SpecifiedOutputPower
        {
            // Returns the backing field as it stands; no default is substituted, so an unset or
            // stored NULL value reads as null.
            get
            {
                return _SpecifiedOutputPower;
            }
            set
            {
                // If no other part of this partial class implements OnSpecifiedOutputPowerChanging
                // or OnSpecifiedOutputPowerChanged, these calls are removed together with the
                // evaluation of their arguments. If they are implemented, they run on every
                // assignment made through this setter.
                OnSpecifiedOutputPowerChanging(value);
                ReportPropertyChanging("SpecifiedOutputPower");
                // The string given to ReportPropertyChanging and ReportPropertyChanged must match
                // the property name exactly so the change tracker can find the member it refers
                // to.
                _SpecifiedOutputPower = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("SpecifiedOutputPower");
                OnSpecifiedOutputPowerChanged();
            }
        }
        /// <summary>
        /// Backing field read by the getter. Assign through the property instead of writing here,
        /// because a direct write skips both hooks and the change reports.
        /// </summary>
        private global::System.Nullable<global::System.Double> _SpecifiedOutputPower;
        partial void OnSpecifiedOutputPowerChanging(global::System.Nullable<global::System.Double> value);
        partial void OnSpecifiedOutputPowerChanged();
    
        /// <summary>
        /// Stored efficiency value. The ModuleEfficiency_ getter further down never reads it and
        /// computes its own figure. The ModuleEfficiency_ setter writes _ModuleEfficiency directly,
        /// without the hooks or change reports this setter raises.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> ModuleEfficiency
        {
            get
            {
                return _ModuleEfficiency;
            }
            set
            {
                OnModuleEfficiencyChanging(value);
                ReportPropertyChanging("ModuleEfficiency");
                _ModuleEfficiency = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ModuleEfficiency");
                OnModuleEfficiencyChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _ModuleEfficiency;
        partial void OnModuleEfficiencyChanging(global::System.Nullable<global::System.Double> value);
        partial void OnModuleEfficiencyChanged();
    
        /// <summary>
        /// Used with Width as the divisor in ModuleEfficiency_. A zero or negative value here makes
        /// that getter return 1. A null here returns 1 only when Width is also not positive, and
        /// otherwise makes the lifted arithmetic produce null.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Height
        {
            get
            {
                return _Height;
            }
            set
            {
                OnHeightChanging(value);
                ReportPropertyChanging("Height");
                _Height = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Height");
                OnHeightChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _Height;
        partial void OnHeightChanging(global::System.Nullable<global::System.Double> value);
        partial void OnHeightChanged();
    
        /// <summary>
        /// Multiplied by Height to form the divisor in ModuleEfficiency_. When both values are
        /// present, the guard there ensures this product is positive before the division runs.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Width
        {
            get
            {
                return _Width;
            }
            set
            {
                OnWidthChanging(value);
                ReportPropertyChanging("Width");
                _Width = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Width");
                OnWidthChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _Width;
        partial void OnWidthChanging(global::System.Nullable<global::System.Double> value);
        partial void OnWidthChanged();
    
        /// <summary>
        /// Mapped as a nullable double, so a missing depth is stored as a database NULL rather than
        /// as 0. Code doing arithmetic with it gets null back while it is unset.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> DepthOfPanel
        {
            get
            {
                return _DepthOfPanel;
            }
            set
            {
                OnDepthOfPanelChanging(value);
                ReportPropertyChanging("DepthOfPanel");
                _DepthOfPanel = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("DepthOfPanel");
                OnDepthOfPanelChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _DepthOfPanel;
        partial void OnDepthOfPanelChanging(global::System.Nullable<global::System.Double> value);
        partial void OnDepthOfPanelChanged();
    
        /// <summary>
        /// Kept independently of the Framed flag further down. Nothing in this class reads, clears
        /// or checks it when Framed is false or null.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> WidthOfFrame
        {
            get
            {
                return _WidthOfFrame;
            }
            set
            {
                OnWidthOfFrameChanging(value);
                ReportPropertyChanging("WidthOfFrame");
                _WidthOfFrame = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("WidthOfFrame");
                OnWidthOfFrameChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _WidthOfFrame;
        partial void OnWidthOfFrameChanging(global::System.Nullable<global::System.Double> value);
        partial void OnWidthOfFrameChanged();
    
        /// <summary>
        /// Nullable like the others. Lifted C# arithmetic on it yields null rather than zero
        /// whenever this value is null.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> ShortCircuitCurrent
        {
            get
            {
                return _ShortCircuitCurrent;
            }
            set
            {
                OnShortCircuitCurrentChanging(value);
                ReportPropertyChanging("ShortCircuitCurrent");
                _ShortCircuitCurrent = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ShortCircuitCurrent");
                OnShortCircuitCurrentChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _ShortCircuitCurrent;
        partial void OnShortCircuitCurrentChanging(global::System.Nullable<global::System.Double> value);
        partial void OnShortCircuitCurrentChanged();
    
        /// <summary>
        /// Separate from Uoc2 further down. The two are independent columns, and setting one never
        /// updates the other.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> OpenCircuitVoltage
        {
            get
            {
                return _OpenCircuitVoltage;
            }
            set
            {
                OnOpenCircuitVoltageChanging(value);
                ReportPropertyChanging("OpenCircuitVoltage");
                _OpenCircuitVoltage = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("OpenCircuitVoltage");
                OnOpenCircuitVoltageChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _OpenCircuitVoltage;
        partial void OnOpenCircuitVoltageChanging(global::System.Nullable<global::System.Double> value);
        partial void OnOpenCircuitVoltageChanged();
    
        /// <summary>
        /// Beyond the partial hooks and SetValidValue, no range or sign check is applied here. Sign
        /// and unit conventions are therefore left to callers.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> VoltageCoefficient
        {
            get
            {
                return _VoltageCoefficient;
            }
            set
            {
                OnVoltageCoefficientChanging(value);
                ReportPropertyChanging("VoltageCoefficient");
                _VoltageCoefficient = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("VoltageCoefficient");
                OnVoltageCoefficientChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _VoltageCoefficient;
        partial void OnVoltageCoefficientChanging(global::System.Nullable<global::System.Double> value);
        partial void OnVoltageCoefficientChanged();
    
        /// <summary>
        /// Follows the same hook and report sequence as VoltageCoefficient. The two coefficients
        /// are stored independently, with no relation enforced between them.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> CurrentCoefficient
        {
            get
            {
                return _CurrentCoefficient;
            }
            set
            {
                OnCurrentCoefficientChanging(value);
                ReportPropertyChanging("CurrentCoefficient");
                _CurrentCoefficient = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("CurrentCoefficient");
                OnCurrentCoefficientChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _CurrentCoefficient;
        partial void OnCurrentCoefficientChanging(global::System.Nullable<global::System.Double> value);
        partial void OnCurrentCoefficientChanged();
    
        /// <summary>
        /// One factor of the numerator in ModuleEfficiency_. If it is null, the product is null, so
        /// that getter returns null once the Width and Height guard has passed.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> MPP_Voltage
        {
            get
            {
                return _MPP_Voltage;
            }
            set
            {
                OnMPP_VoltageChanging(value);
                ReportPropertyChanging("MPP_Voltage");
                _MPP_Voltage = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("MPP_Voltage");
                OnMPP_VoltageChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _MPP_Voltage;
        partial void OnMPP_VoltageChanging(global::System.Nullable<global::System.Double> value);
        partial void OnMPP_VoltageChanged();
    
        /// <summary>
        /// Multiplied by MPP_Voltage in ModuleEfficiency_. A change here is reported only under the
        /// name MPP_Current, so anything listening for ModuleEfficiency_ receives no notice of the
        /// new computed value.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> MPP_Current
        {
            get
            {
                return _MPP_Current;
            }
            set
            {
                OnMPP_CurrentChanging(value);
                ReportPropertyChanging("MPP_Current");
                _MPP_Current = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("MPP_Current");
                OnMPP_CurrentChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _MPP_Current;
        partial void OnMPP_CurrentChanging(global::System.Nullable<global::System.Double> value);
        partial void OnMPP_CurrentChanged();
    
        /// <summary>
        /// A stored null stays distinct from zero and round-trips through the store as NULL.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> MaxSysVoltage
        {
            get
            {
                return _MaxSysVoltage;
            }
            set
            {
                OnMaxSysVoltageChanging(value);
                ReportPropertyChanging("MaxSysVoltage");
                _MaxSysVoltage = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("MaxSysVoltage");
                OnMaxSysVoltageChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _MaxSysVoltage;
        partial void OnMaxSysVoltageChanging(global::System.Nullable<global::System.Double> value);
        partial void OnMaxSysVoltageChanged();
    
        /// <summary>
        /// Holds whatever double is assigned. No range is enforced between the setter's start and
        /// the store.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> AlphaAbsorption
        {
            get
            {
                return _AlphaAbsorption;
            }
            set
            {
                OnAlphaAbsorptionChanging(value);
                ReportPropertyChanging("AlphaAbsorption");
                _AlphaAbsorption = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("AlphaAbsorption");
                OnAlphaAbsorptionChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _AlphaAbsorption;
        partial void OnAlphaAbsorptionChanging(global::System.Nullable<global::System.Double> value);
        partial void OnAlphaAbsorptionChanged();
    
        /// <summary>
        /// The property, its backing field, both hooks and both report strings all use the spelling
        /// EpsilonEmisson, and the EDM mapping matches it. A rename has to change all of them
        /// together with the model entry.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> EpsilonEmisson
        {
            get
            {
                return _EpsilonEmisson;
            }
            set
            {
                OnEpsilonEmissonChanging(value);
                ReportPropertyChanging("EpsilonEmisson");
                _EpsilonEmisson = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("EpsilonEmisson");
                OnEpsilonEmissonChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _EpsilonEmisson;
        partial void OnEpsilonEmissonChanging(global::System.Nullable<global::System.Double> value);
        partial void OnEpsilonEmissonChanged();
    
        /// <summary>
        /// Another independent nullable column. Setting it has no effect on any other member of
        /// this class.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Weight
        {
            get
            {
                return _Weight;
            }
            set
            {
                OnWeightChanging(value);
                ReportPropertyChanging("Weight");
                _Weight = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Weight");
                OnWeightChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _Weight;
        partial void OnWeightChanging(global::System.Nullable<global::System.Double> value);
        partial void OnWeightChanged();
    
        /// <summary>
        /// Its name, the report strings and the conceptual model entry ModCap must stay in step, as
        /// with every scalar here.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> ModCap
        {
            get
            {
                return _ModCap;
            }
            set
            {
                OnModCapChanging(value);
                ReportPropertyChanging("ModCap");
                _ModCap = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ModCap");
                OnModCapChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _ModCap;
        partial void OnModCapChanging(global::System.Nullable<global::System.Double> value);
        partial void OnModCapChanged();
    
        /// <summary>
        /// Nullable double persisted as is. A null means the value was never supplied, and nothing
        /// in this class turns it into a default.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> IAM
        {
            get
            {
                return _IAM;
            }
            set
            {
                OnIAMChanging(value);
                ReportPropertyChanging("IAM");
                _IAM = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("IAM");
                OnIAMChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _IAM;
        partial void OnIAMChanging(global::System.Nullable<global::System.Double> value);
        partial void OnIAMChanged();
    
        /// <summary>
        /// Uses a lowercase "p" in OutputpowerCoefficient, and the report strings and model entry
        /// use the same spelling, so they must all change together.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> OutputpowerCoefficient
        {
            get
            {
                return _OutputpowerCoefficient;
            }
            set
            {
                OnOutputpowerCoefficientChanging(value);
                ReportPropertyChanging("OutputpowerCoefficient");
                _OutputpowerCoefficient = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("OutputpowerCoefficient");
                OnOutputpowerCoefficientChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _OutputpowerCoefficient;
        partial void OnOutputpowerCoefficientChanging(global::System.Nullable<global::System.Double> value);
        partial void OnOutputpowerCoefficientChanged();
    
        /// <summary>
        /// Uoc2, Isc2, Umpp2, Impp2 and G2 are separate nullable columns. The class does not
        /// require them to be set together, so any mix of null and non-null values can be stored.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Uoc2
        {
            get
            {
                return _Uoc2;
            }
            set
            {
                OnUoc2Changing(value);
                ReportPropertyChanging("Uoc2");
                _Uoc2 = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Uoc2");
                OnUoc2Changed();
            }
        }
        private global::System.Nullable<global::System.Double> _Uoc2;
        partial void OnUoc2Changing(global::System.Nullable<global::System.Double> value);
        partial void OnUoc2Changed();
    
        /// <summary>
        /// Stored independently of ShortCircuitCurrent. Neither setter touches the other column.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Isc2
        {
            get
            {
                return _Isc2;
            }
            set
            {
                OnIsc2Changing(value);
                ReportPropertyChanging("Isc2");
                _Isc2 = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Isc2");
                OnIsc2Changed();
            }
        }
        private global::System.Nullable<global::System.Double> _Isc2;
        partial void OnIsc2Changing(global::System.Nullable<global::System.Double> value);
        partial void OnIsc2Changed();
    
        /// <summary>
        /// Stored independently of MPP_Voltage. ModuleEfficiency_ reads only MPP_Voltage, never
        /// this value.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Umpp2
        {
            get
            {
                return _Umpp2;
            }
            set
            {
                OnUmpp2Changing(value);
                ReportPropertyChanging("Umpp2");
                _Umpp2 = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Umpp2");
                OnUmpp2Changed();
            }
        }
        private global::System.Nullable<global::System.Double> _Umpp2;
        partial void OnUmpp2Changing(global::System.Nullable<global::System.Double> value);
        partial void OnUmpp2Changed();
    
        /// <summary>
        /// Stored independently of MPP_Current. ModuleEfficiency_ reads only MPP_Current, never
        /// this value.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> Impp2
        {
            get
            {
                return _Impp2;
            }
            set
            {
                OnImpp2Changing(value);
                ReportPropertyChanging("Impp2");
                _Impp2 = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Impp2");
                OnImpp2Changed();
            }
        }
        private global::System.Nullable<global::System.Double> _Impp2;
        partial void OnImpp2Changing(global::System.Nullable<global::System.Double> value);
        partial void OnImpp2Changed();
    
        /// <summary>
        /// Same hook and report sequence as the neighbouring scalars, with null allowed.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> G2
        {
            get
            {
                return _G2;
            }
            set
            {
                OnG2Changing(value);
                ReportPropertyChanging("G2");
                _G2 = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("G2");
                OnG2Changed();
            }
        }
        private global::System.Nullable<global::System.Double> _G2;
        partial void OnG2Changing(global::System.Nullable<global::System.Double> value);
        partial void OnG2Changed();
    
        /// <summary>
        /// A nullable Boolean has three states. Code testing it must handle null separately,
        /// because neither "== true" nor "== false" holds for null.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Boolean> StandardPartLoadOperation
        {
            get
            {
                return _StandardPartLoadOperation;
            }
            set
            {
                OnStandardPartLoadOperationChanging(value);
                ReportPropertyChanging("StandardPartLoadOperation");
                _StandardPartLoadOperation = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("StandardPartLoadOperation");
                OnStandardPartLoadOperationChanged();
            }
        }
        private global::System.Nullable<global::System.Boolean> _StandardPartLoadOperation;
        partial void OnStandardPartLoadOperationChanging(global::System.Nullable<global::System.Boolean> value);
        partial void OnStandardPartLoadOperationChanged();
    
        /// <summary>
        /// Stored independently of PosTolerance. No ordering or sign relation between the two is
        /// enforced here.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> NegTolerance
        {
            get
            {
                return _NegTolerance;
            }
            set
            {
                OnNegToleranceChanging(value);
                ReportPropertyChanging("NegTolerance");
                _NegTolerance = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("NegTolerance");
                OnNegToleranceChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _NegTolerance;
        partial void OnNegToleranceChanging(global::System.Nullable<global::System.Double> value);
        partial void OnNegToleranceChanged();
    
        /// <summary>
        /// Paired with NegTolerance only by name. Assigning one does not validate against or adjust
        /// the other.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> PosTolerance
        {
            get
            {
                return _PosTolerance;
            }
            set
            {
                OnPosToleranceChanging(value);
                ReportPropertyChanging("PosTolerance");
                _PosTolerance = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("PosTolerance");
                OnPosToleranceChanged();
            }
        }
        private global::System.Nullable<global::System.Double> _PosTolerance;
        partial void OnPosToleranceChanging(global::System.Nullable<global::System.Double> value);
        partial void OnPosToleranceChanged();
    
        /// <summary>
        /// Three-state flag like StandardPartLoadOperation. Null is stored as a database NULL and
        /// is distinct from false.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Boolean> OnlyTransformerInverter
        {
            get
            {
                return _OnlyTransformerInverter;
            }
            set
            {
                OnOnlyTransformerInverterChanging(value);
                ReportPropertyChanging("OnlyTransformerInverter");
                _OnlyTransformerInverter = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("OnlyTransformerInverter");
                OnOnlyTransformerInverterChanged();
            }
        }
        private global::System.Nullable<global::System.Boolean> _OnlyTransformerInverter;
        partial void OnOnlyTransformerInverterChanging(global::System.Nullable<global::System.Boolean> value);
        partial void OnOnlyTransformerInverterChanged();
    
        /// <summary>
        /// Nullable double with no conversion applied on the way in. The stored value is exactly
        /// what the caller assigned.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> IncreaseU0
        {
            get
            {
                return _IncreaseU0;
            }
            set
            {
                OnIncreaseU0Changing(value);
                ReportPropertyChanging("IncreaseU0");
                _IncreaseU0 = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("IncreaseU0");
                OnIncreaseU0Changed();
            }
        }
        private global::System.Nullable<global::System.Double> _IncreaseU0;
        partial void OnIncreaseU0Changing(global::System.Nullable<global::System.Double> value);
        partial void OnIncreaseU0Changed();
    
        /// <summary>
        /// A nullable Int32, unlike NrOfCellsPerString further down, which is a double held only in
        /// memory. The two are not linked, so setting one leaves the other unchanged.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Int32> CellCount
        {
            get
            {
                return _CellCount;
            }
            set
            {
                OnCellCountChanging(value);
                ReportPropertyChanging("CellCount");
                _CellCount = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("CellCount");
                OnCellCountChanged();
            }
        }
        private global::System.Nullable<global::System.Int32> _CellCount;
        partial void OnCellCountChanging(global::System.Nullable<global::System.Int32> value);
        partial void OnCellCountChanged();
    
        /// <summary>
        /// Independent of IsZweiDiodenModell, which looks only at Rs. Setting this count does not
        /// change that flag.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Int32> DiodeCount
        {
            get
            {
                return _DiodeCount;
            }
            set
            {
                OnDiodeCountChanging(value);
                ReportPropertyChanging("DiodeCount");
                _DiodeCount = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("DiodeCount");
                OnDiodeCountChanged();
            }
        }
        private global::System.Nullable<global::System.Int32> _DiodeCount;
        partial void OnDiodeCountChanging(global::System.Nullable<global::System.Int32> value);
        partial void OnDiodeCountChanged();
    
        /// <summary>
        /// Three-state flag. Null, true and false are all persisted distinctly.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Boolean> StandardCellConnection
        {
            get
            {
                return _StandardCellConnection;
            }
            set
            {
                OnStandardCellConnectionChanging(value);
                ReportPropertyChanging("StandardCellConnection");
                _StandardCellConnection = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("StandardCellConnection");
                OnStandardCellConnectionChanged();
            }
        }
        private global::System.Nullable<global::System.Boolean> _StandardCellConnection;
        partial void OnStandardCellConnectionChanging(global::System.Nullable<global::System.Boolean> value);
        partial void OnStandardCellConnectionChanged();
    
        /// <summary>
        /// Three-state flag. WidthOfFrame is not cleared or checked when this flag is false or
        /// null.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Boolean> Framed
        {
            get
            {
                return _Framed;
            }
            set
            {
                OnFramedChanging(value);
                ReportPropertyChanging("Framed");
                _Framed = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Framed");
                OnFramedChanged();
            }
        }
        private global::System.Nullable<global::System.Boolean> _Framed;
        partial void OnFramedChanging(global::System.Nullable<global::System.Boolean> value);
        partial void OnFramedChanged();
    
        /// <summary>
        /// Three-state flag. Callers that need a definite answer must choose how to treat null
        /// themselves.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Boolean> HorizontalMounting
        {
            get
            {
                return _HorizontalMounting;
            }
            set
            {
                OnHorizontalMountingChanging(value);
                ReportPropertyChanging("HorizontalMounting");
                _HorizontalMounting = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("HorizontalMounting");
                OnHorizontalMountingChanged();
            }
        }
        private global::System.Nullable<global::System.Boolean> _HorizontalMounting;
        partial void OnHorizontalMountingChanging(global::System.Nullable<global::System.Boolean> value);
        partial void OnHorizontalMountingChanged();
    
        /// <summary>
        /// Nullable double stored as assigned, with no scaling applied.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public global::System.Nullable<global::System.Double> RedEff200
        {
            get
            {
                return _RedEff200;
            }
            set
            {
                OnRedEff200Changing(value);
                ReportPropertyChanging("RedEff200");
                _RedEff200 = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("RedEff200");
                OnRedEff200Changed();
            }
        }
        private global::System.Nullable<global::System.Double> _RedEff200;
        partial void OnRedEff200Changing(global::System.Nullable<global::System.Double> value);
        partial void OnRedEff200Changed();

        #endregion

    
        #region Navigation Properties
    
        /// <summary>
        /// Both accessors go through the relationship manager using the relationship name
        /// FK_PVModules_CellType and the role PV_CellTypes, which must match the model. XmlIgnore
        /// and SoapIgnore keep it out of XML and SOAP serialization. DataMember includes it in
        /// data-contract serialization, where IsReference=true on the class preserves object
        /// identity across cycles.
        /// </summary>
        [XmlIgnore]
        [SoapIgnore]
        [DataMemberAttribute()]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_PVModules_CellType", "PV_CellTypes")]
        public PV_CellType PV_CellType
        {
            // Returns the reference's Value. This is null when no cell type is set or it has not
            // been loaded, unless the context has lazy loading enabled.
            get
            {
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<PV_CellType>("QuareTix.DB.PV3.FK_PVModules_CellType", "PV_CellTypes").Value;
            }
            // Assigning sets the reference's Value, which updates the relationship in the change
            // tracker. Assigning null removes the link.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<PV_CellType>("QuareTix.DB.PV3.FK_PVModules_CellType", "PV_CellTypes").Value = value;
            }
        }
        /// <summary>
        /// Gives access to the reference object itself, for loading it explicitly or working with
        /// its key. BrowsableAttribute(false) hides it from property grids.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<PV_CellType> PV_CellTypeReference
        {
            get
            {
                // Returns the same reference object that PV_CellType reads and writes, so both
                // views always agree.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<PV_CellType>("QuareTix.DB.PV3.FK_PVModules_CellType", "PV_CellTypes");
            }
            set
            {
                // A null assignment is ignored and the existing reference stays in place. A
                // non-null one is handed to InitializeRelatedReference, so the manager adopts it
                // under the same relationship and role.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<PV_CellType>("QuareTix.DB.PV3.FK_PVModules_CellType", "PV_CellTypes", value);
                }
            }
        }

        #endregion

        #region Interface of IPvModuleVerificationModel

        /// <summary>
        /// Computed on each read and neither mapped nor a data member. With MPP_Voltage 30,
        /// MPP_Current 8, Width 1000 and Height 1600, the getter computes 240 / 1,600,000 =
        /// 0.00015, then times 100 times 1000 = 15. The result depends on the units Width and
        /// Height are given in, since other units for the same module give another figure.
        /// </summary>
        public double? ModuleEfficiency_
        {
            get
            {
                // Returns 1 when neither Width nor Height is positive, or when either one is zero
                // or negative; a null counts as not positive here. If just one of them is missing,
                // the fallback is skipped and the lifted arithmetic below gives null.
                if ((!(Width > 0) && !(Height > 0)) || Width <= 0 || Height <= 0)
                    return 1;

                // Profiler: This must be calculated
                return (MPP_Voltage * MPP_Current) / (Width * Height) * 100 * 1000;
            }
            // Stores into the mapped field of ModuleEfficiency without hooks or change reports.
            // The getter above ignores that field entirely.
            set
            {
                _ModuleEfficiency = value;
            }
        }

        /// <summary>
        /// When the PV_CellType reference holds an entity, its ID wins and the stored field is
        /// ignored. The field is returned only while no cell type is attached. Setting this
        /// property never changes the relationship, so while a cell type is attached, the getter
        /// keeps returning that entity's ID.
        /// </summary>
        public Guid PV_CellTypeID
        {
            get {
                // Reads through the PV_CellType getter, so any loading behaviour of that
                // navigation property applies here too.
                return PV_CellType == null ? _PV_CellTypeID : PV_CellType.ID;
            }
            set { _PV_CellTypeID = value; }
        }

        /// <summary>
        /// These plain properties have no change notification and no mapping. Values set here are
        /// lost whenever the entity is read again from the store as a new object.
        /// </summary>
        public double? Egap
        {
            get { return _Egap; }
            set { _Egap = value; }
        }
        public double? M1
        {
            get { return _M1; }
            set { _M1 = value; }
        }
        public double? M2
        {
            get { return _M2; }
            set { _M2 = value; }
        }
        public double? C1
        {
            get { return _C1; }
            set { _C1 = value; }
        }
        public double? C2
        {
            get { return _C2; }
            set { _C2 = value; }
        }
        public double? CS1
        {
            get { return _CS1; }
            set { _CS1 = value; }
        }
        public double? CS2
        {
            get { return _CS2; }
            set { _CS2 = value; }
        }
        /// <summary>
        /// Besides holding its value, Rs alone decides IsZweiDiodenModell.
        /// </summary>
        public double? Rs
        {
            get { return _Rs; }
            set { _Rs = value; }
        }
        public double? Rp
        {
            get { return _Rp; }
            set { _Rp = value; }
        }
        public double? Iph
        {
            get { return _Iph; }
            set { _Iph = value; }
        }
        /// <summary>
        /// A double rather than an integer, and unrelated to the mapped CellCount. Each must be
        /// kept up to date separately.
        /// </summary>
        public double? NrOfCellsPerString
        {
            get { return _NrOfCellsPerString; }
            set { _NrOfCellsPerString = value; }
        }
        public double? NrOfStrings
        {
            get { return _NrOfStrings; }
            set { _NrOfStrings = value; }
        }
        /// <summary>
        /// True exactly when Rs has a value, including zero. No other field, such as Rp or
        /// DiodeCount, is consulted. It is read-only, so it can never be out of step with Rs.
        /// </summary>
        public bool IsZweiDiodenModell
        {
            get
            {
                return Rs != null;
            }
        }

        #endregion
        #region Private fields
        /// <summary>
        /// Fallback ID that PV_CellTypeID returns only while no PV_CellType entity is attached.
        /// </summary>
        Guid _PV_CellTypeID;

        /// <summary>
        /// Backing storage for the interface properties above. Without data-member or EDM
        /// attributes, these are skipped by data-contract serialization and by the entity mapping,
        /// and they start as null on every new or materialised instance.
        /// </summary>
        double? _Egap;
        double? _M1;
        double? _M2;
        double? _C1;
        double? _C2;
        double? _Rp;
        double? _Rs;
        double? _CS1;
        double? _CS2;
        double? _Iph;
        double? _NrOfCellsPerString;
        double? _NrOfStrings;

        #endregion

    }
}
