#pragma warning disable 1591

namespace QuareTix.PV.Contracts.Model
{
	/// <summary>
	/// No Metadata Documentation available.
	/// </summary>
	[global::System.Data.Objects.DataClasses.EdmEntityType(NamespaceName="QuareTix.DB.PV3", Name="Products_PVInvBidirectional")]
	[global::System.Runtime.Serialization.DataContractAttribute(IsReference=true, Namespace="")]
	[global::System.Serializable()]
	[global::QuareTix.PV.Contracts.AlsavexProduct3("73756A42-891A-4631-8F1A-F9567BE721CE")]
	public class Products_PVInvBidirectional : Product, global::QuareTix.PV.Contracts.IProduct
	{
		#region Factory Method

		/// <summary>
		/// Create a new Products_PVInvBidirectional object.
		/// </summary>
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public static Products_PVInvBidirectional CreateProducts_PVInvBidirectional(global::System.Guid id, global::System.String name, global::System.DateTime createdAt, global::System.DateTime updatedAt)
		{
			Products_PVInvBidirectional products_PVInvBidirectional = new Products_PVInvBidirectional();
			products_PVInvBidirectional.ID = id;
			products_PVInvBidirectional.Name = name;
			products_PVInvBidirectional.CreatedAt = createdAt;
			products_PVInvBidirectional.UpdatedAt = updatedAt;
			return products_PVInvBidirectional;
		}

		#endregion

		#region Simple Properties

		/// <summary>
		/// Nominal Output Voltage Nominal Output Voltage as specified by the manufacturer and unit of measure is V
		/// </summary>
		/// <long-description>
		/// Nominal Output Voltage as specified by the manufacturer and unit of measure is V
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Double> AC_RatedVoltage
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _AC_RatedVoltage;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("AC_RatedVoltage");
				_AC_RatedVoltage = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("AC_RatedVoltage");
			}
		}
		private global::System.Nullable<global::System.Double> _AC_RatedVoltage;

		/// <summary>
		/// AC Rated Power at 25° C AC Rated Power at 25° C as specified by the manufacturer of the inverter and unit of measure is VA
		/// </summary>
		/// <long-description>
		/// AC Rated Power at 25° C as specified by the manufacturer of the inverter and unit of measure is VA
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Double> AC_RatedPower_25C
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _AC_RatedPower_25C;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("AC_RatedPower_25C");
				_AC_RatedPower_25C = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("AC_RatedPower_25C");
			}
		}
		private global::System.Nullable<global::System.Double> _AC_RatedPower_25C;

		/// <summary>
		/// Maximum continuous generation current Maximum continuous generation current as specified by the manufacturer and unit of measure is A
		/// </summary>
		/// <long-description>
		/// Maximum continuous generation current as specified by the manufacturer and unit of measure is A
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Double> AC_MaxGenCurrent
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _AC_MaxGenCurrent;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("AC_MaxGenCurrent");
				_AC_MaxGenCurrent = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("AC_MaxGenCurrent");
			}
		}
		private global::System.Nullable<global::System.Double> _AC_MaxGenCurrent;

		/// <summary>
		/// Maximum Battery Input Voltage The maximun battery voltage is specified by manufacturer and unit of measure is V
		/// </summary>
		/// <long-description>
		/// The maximun battery voltage is specified by manufacturer and unit of measure is V
		/// </long-description>
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		public global::System.Nullable<global::System.Double> Batt_MaxInputVoltage
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _Batt_MaxInputVoltage;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("Batt_MaxInputVoltage");
				_Batt_MaxInputVoltage = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("Batt_MaxInputVoltage");
			}
		}
		private global::System.Nullable<global::System.Double> _Batt_MaxInputVoltage;

		/// <summary>
		/// Minimum Battery Input Voltage The minimun battery voltage is specificed by manufacturer and unit of measure is V.
		/// </summary>
		/// <long-description>
		/// The minimun battery voltage is specificed by manufacturer and unit of measure is V.
		/// </long-description>
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		public global::System.Nullable<global::System.Double> Batt_MinInputVoltage
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _Batt_MinInputVoltage;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("Batt_MinInputVoltage");
				_Batt_MinInputVoltage = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("Batt_MinInputVoltage");
			}
		}
		private global::System.Nullable<global::System.Double> _Batt_MinInputVoltage;

		/// <summary>
		/// Rated Battery Input Voltage The rated battery voltage is specified by manufacturer and unit of measure is V.
		/// </summary>
		/// <long-description>
		/// The rated battery voltage is specified by manufacturer and unit of measure is V.
		/// </long-description>
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		public global::System.Nullable<global::System.Double> Batt_RatedInputVoltage
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _Batt_RatedInputVoltage;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("Batt_RatedInputVoltage");
				_Batt_RatedInputVoltage = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("Batt_RatedInputVoltage");
			}
		}
		private global::System.Nullable<global::System.Double> _Batt_RatedInputVoltage;

		/// <summary>
		/// Maximum Battery Current The maximum battery current is sepcified by manufacturer and unit of measure is A.
		/// </summary>
		/// <long-description>
		/// The maximum battery current is sepcified by manufacturer and unit of measure is A.
		/// </long-description>
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		public global::System.Nullable<global::System.Double> Batt_MaxCurrent
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _Batt_MaxCurrent;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("Batt_MaxCurrent");
				_Batt_MaxCurrent = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("Batt_MaxCurrent");
			}
		}
		private global::System.Nullable<global::System.Double> _Batt_MaxCurrent;

		/// <summary>
		/// VA power draw from the PCS when the unit is operating without the last VA draw off the unit QEvalue - Ppc   where Ppc = VA power draw from the PCS at full output Ite
		/// </summary>
		/// <long-description>
		/// VA power draw from the PCS when the unit is operating without the last VA draw off the unit.  QEvalue - Ppc   where Ppc = VA power draw from the PCS at full outputIte
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Double> Consumption_WithoutLast
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _Consumption_WithoutLast;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("Consumption_WithoutLast");
				_Consumption_WithoutLast = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("Consumption_WithoutLast");
			}
		}
		private global::System.Nullable<global::System.Double> _Consumption_WithoutLast;

		/// <summary>
		/// VA power draw  when the unit is in standby   where Ptare = VA power draw when in standby    Ptare
		/// </summary>
		/// <long-description>
		/// VA power draw  when the unit is in standby   where Ptare = VA power draw when in standby    Ptare
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Double> Consumption_Standby
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _Consumption_Standby;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("Consumption_Standby");
				_Consumption_Standby = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("Consumption_Standby");
			}
		}
		private global::System.Nullable<global::System.Double> _Consumption_Standby;

		/// <summary>
		/// The 30 minute peak VA power (second highest power in the interval) delivered to the grid when operating at the maximum specified ambient temperature This value is given in VA at a specified rated AC voltage (typically nominal voltage o
		/// </summary>
		/// <long-description>
		/// The 30 minute peak VA power (second highest power in the inverval) delivered to the grid when operating at the maximum specified ambient temperature.  This value is given in VA at a specified rated AC voltage (typically nominal voltage of system)
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Double> AC_30MinPower
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _AC_30MinPower;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("AC_30MinPower");
				_AC_30MinPower = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("AC_30MinPower");
			}
		}
		private global::System.Nullable<global::System.Double> _AC_30MinPower;

		/// <summary>
		/// AC Power Rating, 60 minutes AC Power Rating, 60 minutes as specified by the manufacturer of the inverter and unit of measure is VA
		/// </summary>
		/// <long-description>
		/// AC Power Rating, 60 minutes as specified by the manufacturer of the inverter and unit of measure is VA
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Double> AC_60MinPower
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _AC_60MinPower;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("AC_60MinPower");
				_AC_60MinPower = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("AC_60MinPower");
			}
		}
		private global::System.Nullable<global::System.Double> _AC_60MinPower;

		/// <summary>
		/// Recovery Time Recovery Time as specified by the manufacturer of the PCS and unit of measure is seconds
		/// </summary>
		/// <long-description>
		/// Recovery Time as specified by the manufacturer of the PCS and unit of measure is seconds
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Double> RecoveryTime
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _RecoveryTime;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("RecoveryTime");
				_RecoveryTime = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("RecoveryTime");
			}
		}
		private global::System.Nullable<global::System.Double> _RecoveryTime;

		/// <summary>
		/// Maximum number of Inverters Parallel for single phase connection - not specified by the Inverter Manufacturer and filled in by Authorized Inverter Sizer? (a-number not given as of 19 June 2010)
		/// </summary>
		/// <long-description>
		/// Maximum number of Inverters Parallel for single phase connection - not specified by the Inverter Manufacturer and filled in by Authorized Inverter Sizer? (answer not given as of 19 June 2010)
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Int32> MaxNumberParallel1Phase
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _MaxNumberParallel1Phase;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("MaxNumberParallel1Phase");
				_MaxNumberParallel1Phase = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("MaxNumberParallel1Phase");
			}
		}
		private global::System.Nullable<global::System.Int32> _MaxNumberParallel1Phase;

		/// <summary>
		/// Maximum number of Inverters Parallel for dual phase connection -  not specified by the inverter Manufacturer and filled in by the Authorized Inverter Sizer? (answer not given as of 19 June 2010)
		/// </summary>
		/// <long-description>
		/// Maximum number of Inverters Parallel for dual phase connection -  not specified by the inverter Manufacturer and filled in by the Authorized Inverter Sizer? (answer not given as of 19 June 2010)
		/// </long-description>
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		public global::System.Nullable<global::System.Int32> MaxNumberParallel2Phase
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _MaxNumberParallel2Phase;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("MaxNumberParallel2Phase");
				_MaxNumberParallel2Phase = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("MaxNumberParallel2Phase");
			}
		}
		private global::System.Nullable<global::System.Int32> _MaxNumberParallel2Phase;

		/// <summary>
		/// Maximum number of Inverters Parallel for tri phase connection - not specified by the inverter Manufacturer and filled in by Authorized Inverter Sizer? (answer not given as of 19 June 2010)
		/// </summary>
		/// <long-description>
		/// Maximum number of Inverters Parallel for tri phase connection - not specified by the inverter Manufacturer and filled in by Authorized Inverter Sizer? (answer not given as of 19 June 2010)
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Int32> MaxNumberParallel3Phase
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _MaxNumberParallel3Phase;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("MaxNumberParallel3Phase");
				_MaxNumberParallel3Phase = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("MaxNumberParallel3Phase");
			}
		}
		private global::System.Nullable<global::System.Int32> _MaxNumberParallel3Phase;

		/// <summary>
		/// Acceptable AC rated voltage (from) Acceptabe AC Rated voltage range. From specifies lower range. AC voltage is specified by manufacturer and unit of measure is V.
		/// </summary>
		/// <long-description>
		/// Acceptabe AC Rated voltage range.  From specifies lower range.  AC voltage is specified by manufacturer and unit of measure is V.
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Double> AC_RatedVoltageFrom
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _AC_RatedVoltageFrom;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("AC_RatedVoltageFrom");
				_AC_RatedVoltageFrom = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("AC_RatedVoltageFrom");
			}
		}
		private global::System.Nullable<global::System.Double> _AC_RatedVoltageFrom;

		/// <summary>
		/// Acceptable AC rated voltage (to) Acceptabe AC Rated voltage range. To specifies higher range. AC voltage is specified by manufacturer and unit of measure is V.
		/// </summary>
		/// <long-description>
		/// Acceptabe AC Rated voltage range.  To specifies higher range.  AC voltage is specified by manufacturer and unit of measure is V.
		/// </long-description>
		[global::System.Data.Objects.DataClasses.EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		public global::System.Nullable<global::System.Double> AC_RatedVoltageTo
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return _AC_RatedVoltageTo;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				ReportPropertyChanging("AC_RatedVoltageTo");
				_AC_RatedVoltageTo = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
				ReportPropertyChanged("AC_RatedVoltageTo");
			}
		}
		private global::System.Nullable<global::System.Double> _AC_RatedVoltageTo;

		#endregion

		#region Navigation Properties
	    
		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[global::System.Data.Objects.DataClasses.EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_InvEfficiencyPoints_PVInvBidirectional", "InvBiDirectEfficiencyPoints")]
		[global::System.Runtime.Serialization.DataMemberAttribute()]
		[global::System.Xml.Serialization.XmlIgnoreAttribute()]
		[global::System.Xml.Serialization.SoapIgnoreAttribute()]
		public global::System.Data.Objects.DataClasses.EntityCollection<global::QuareTix.PV.Contracts.Model.InvBiDirectEfficiencyPoints> InvBiDirectEfficiencyPoints
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return ((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<global::QuareTix.PV.Contracts.Model.InvBiDirectEfficiencyPoints>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvBidirectional", "InvBiDirectEfficiencyPoints");
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				if ((value != null))
				{
					((global::System.Data.Objects.DataClasses.IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<global::QuareTix.PV.Contracts.Model.InvBiDirectEfficiencyPoints>("QuareTix.DB.PV3.FK_InvEfficiencyPoints_PVInvBidirectional", "InvBiDirectEfficiencyPoints", value);
				}
			}
		}

		#endregion

		#region Shared Members

		public bool Can1PhaseSystems
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return MaxNumberParallel1Phase.GetValueOrDefault() > 0; }
		}

		public bool Can2PhaseSystems
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return MaxNumberParallel2Phase.GetValueOrDefault() > 0; }
		}

		public bool Can3PhaseSystems
		{
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get { return MaxNumberParallel3Phase.GetValueOrDefault() > 0; }
		}
		#endregion
	}
}

#pragma warning restore 1591
