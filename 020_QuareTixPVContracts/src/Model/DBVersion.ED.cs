/*
 * Defines an Entity Framework entity for a database version row. It holds a key, a Version, a
 * MinorVersion, an optional MinorVersion2 and an UpdatedAt timestamp. Each setter routes its write
 * through StructuralObject.SetValidValue between ReportPropertyChanging and ReportPropertyChanged
 * so the change tracker records edits. DataContract with IsReference lets instances travel through
 * data-contract serialization.
 */
namespace QuareTix.PV.Contracts.Model
{
	using System;
	using System.Data.Objects.DataClasses;
	using System.Runtime.Serialization;
	
	[EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="DBVersion")]
	[Serializable()]
	[DataContract(IsReference=true, Namespace="")]
	public class DBVersion : EntityObject
	{
		/// <summary>
		/// Fills every non-nullable column; MinorVersion2 is left null, since it is the only
		/// nullable one.
		/// </summary>
		public static DBVersion CreateDBVersion(global::System.Guid id, global::System.Int32 version, global::System.DateTime updatedAt, global::System.Int32 minorVersion)
		{
			DBVersion dBVersion = new DBVersion();
			dBVersion.ID = id;
			dBVersion.Version = version;
			dBVersion.UpdatedAt = updatedAt;
			dBVersion.MinorVersion = minorVersion;
			return dBVersion;
		}

		[EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
		[DataMemberAttribute()]
		public global::System.Guid ID
		{
			get
			{
				return this._ID;
			}
			set
			{
				// Only the key setter compares first, and it stays silent when the Guid is
				// unchanged.
				if (this._ID != value)
				{
					this.ReportPropertyChanging("ID");
					this._ID = StructuralObject.SetValidValue(value);
					this.ReportPropertyChanged("ID");
				}
			}
		}
		private global::System.Guid _ID;

		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
		[DataMemberAttribute()]
		public global::System.Int32 Version
		{
			get
			{
				return this._Version;
			}
			set
			{
				// Version, UpdatedAt and MinorVersion report a change on every assignment, even of
				// the current value.
				this.ReportPropertyChanging("Version");
				this._Version = StructuralObject.SetValidValue(value);
				this.ReportPropertyChanged("Version");
			}
		}
		private global::System.Int32 _Version;

		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
		[DataMemberAttribute()]
		public global::System.DateTime UpdatedAt
		{
			get
			{
				return this._UpdatedAt;
			}
			set
			{
				this.ReportPropertyChanging("UpdatedAt");
				this._UpdatedAt = StructuralObject.SetValidValue(value);
				this.ReportPropertyChanged("UpdatedAt");
			}
		}
		private global::System.DateTime _UpdatedAt;

		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
		[DataMemberAttribute()]
		public global::System.Int32 MinorVersion
		{
			get
			{
				return this._MinorVersion;
			}
			set
			{
				this.ReportPropertyChanging("MinorVersion");
				this._MinorVersion = StructuralObject.SetValidValue(value);
				this.ReportPropertyChanged("MinorVersion");
			}
		}
		private global::System.Int32 _MinorVersion;

		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[DataMemberAttribute()]
		public global::System.Nullable<global::System.Int32> MinorVersion2
		{
			get
			{
				return this._MinorVersion2;
			}
			set
			{
				this.ReportPropertyChanging("MinorVersion2");
				// The Nullable<Int32> overload accepts null, which the IsNullable=true mapping
				// permits for this column alone in the entity.
				this._MinorVersion2 = StructuralObject.SetValidValue(value);
				this.ReportPropertyChanged("MinorVersion2");
			}
		}
		private Nullable<global::System.Int32> _MinorVersion2;
	}
}
