/*
 * Defines an Entity Framework entity for a country row. It exposes a key, a name, a timestamp and
 * two code columns as scalar properties, plus seven navigation collections to related products,
 * names, tariffs, states and utility companies. Every scalar setter wraps its write in
 * ReportPropertyChanging and ReportPropertyChanged so the object context's change tracker sees the
 * edit. Collections are resolved through the RelationshipManager by association and role name, so
 * those strings must match the model. Instances sort and print by Name through CompareTo and
 * ToString.
 */
namespace QuareTix.PV.Contracts.Model
{
	using System;
	using System.Data.Objects.DataClasses;
	using System.Runtime.Serialization;
	using System.Xml.Serialization;

	[Serializable()]
	[EdmEntityType(NamespaceName="QuareTix.DB.PV3", Name="Country")]
	[DataContract(IsReference=true, Namespace="")]
	public class Country : EntityObject, ICountry, IComparable<ICountry>
	{
		/// <summary>
		/// Sets only the non-nullable columns, ID and UpdatedAt; Name, IsoCode and IsoCode2 stay
		/// null until assigned, which their nullable mapping allows.
		/// </summary>
		public static Country CreateCountry(global::System.Guid id, global::System.DateTime updatedAt)
		{
			Country country = new Country();
			country.ID = id;
			country.UpdatedAt = updatedAt;
			return country;
		}
		
		[EdmScalarProperty(EntityKeyProperty=true, IsNullable=false)]
		[DataMember()]
		public global::System.Guid ID
		{
			get
			{
				return this._ID;
			}
			set
			{
				// Unlike the other setters, the key setter skips change notification when the
				// value is unchanged, so reassigning the same Guid on an attached entity reports
				// no key modification.
				if (this._ID != value)
				{
					this.ReportPropertyChanging("ID");
					this._ID = StructuralObject.SetValidValue(value);
					this.ReportPropertyChanged("ID");
				}
			}
		}
		private global::System.Guid _ID;
		
		[EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public global::System.String Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				this.ReportPropertyChanging("Name");
				// The true argument tells SetValidValue that null is acceptable, matching
				// IsNullable=true on the mapping; IsoCode and IsoCode2 do the same.
				this._Name = StructuralObject.SetValidValue(value, true);
				this.ReportPropertyChanged("Name");
			}
		}
		private global::System.String _Name;
		
		[EdmScalarProperty(EntityKeyProperty=false, IsNullable=false)]
		[DataMember()]
		public global::System.DateTime UpdatedAt
		{
			get
			{
				return this._UpdatedAt;
			}
			set
			{
				// There is no equality check here, so assigning the current value still raises
				// both notifications.
				this.ReportPropertyChanging("UpdatedAt");
				this._UpdatedAt = StructuralObject.SetValidValue(value);
				this.ReportPropertyChanged("UpdatedAt");
			}
		}
		private global::System.DateTime _UpdatedAt;

		[EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public global::System.String IsoCode
		{
			get
			{
				return this._IsoCode;
			}
			set
			{
				this.ReportPropertyChanging("IsoCode");
				this._IsoCode = StructuralObject.SetValidValue(value, true);
				this.ReportPropertyChanged("IsoCode");
			}
		}
		private global::System.String _IsoCode;
		
		[EdmScalarProperty(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public global::System.String IsoCode2
		{
			get
			{
				return this._IsoCode2;
			}
			set
			{
				this.ReportPropertyChanging("IsoCode2");
				this._IsoCode2 = StructuralObject.SetValidValue(value, true);
				this.ReportPropertyChanged("IsoCode2");
			}
		}
		private global::System.String _IsoCode2;
		
		/// <summary>
		/// DataMember keeps the related collection in data-contract serialization, while XmlIgnore
		/// and SoapIgnore drop it from XML and SOAP serialization; IsReference on the class lets
		/// back-references between entities serialize without looping.
		/// </summary>
		[DataMember()]
		[EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_ExclusiveAvailableProducts_Countries", "ExclusiveAvailableProducts")]
		[XmlIgnore]
		[SoapIgnore]
		public EntityCollection<ExclusiveAvailableProduct> ExclusiveAvailableProducts
		{
			get
			{
				// The first argument is the namespace-qualified association and the second is the
				// target role; if either does not match the model, the lookup fails at run time.
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<ExclusiveAvailableProduct>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Countries", "ExclusiveAvailableProducts");
			}
			set
			{
				// A null assignment is ignored, leaving the collection the RelationshipManager
				// already holds; a non-null one is passed to InitializeRelatedCollection to become
				// this entity's collection for the association.
				if ((value != null))
				{
					((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<ExclusiveAvailableProduct>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Countries", "ExclusiveAvailableProducts", value);
				}
			}
		}
		
		[DataMember()]
		[EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_LocalizedCompanyNames_Countries", "LocalizedCompanyNames")]
		[XmlIgnore]
		[SoapIgnore]
		public EntityCollection<LocalizedCompanyName> LocalizedCompanyNames
		{
			get
			{
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<LocalizedCompanyName>("QuareTix.DB.PV3.FK_LocalizedCompanyNames_Countries", "LocalizedCompanyNames");
			}
			set
			{
				if ((value != null))
				{
					((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<LocalizedCompanyName>("QuareTix.DB.PV3.FK_LocalizedCompanyNames_Countries", "LocalizedCompanyNames", value);
				}
			}
		}
		
		[DataMember()]
		[EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_LocalizedProductNames_Countries", "LocalizedProductNames")]
		[XmlIgnore]
		[SoapIgnore]
		public EntityCollection<LocalizedProductName> LocalizedProductNames
		{
			get
			{
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<LocalizedProductName>("QuareTix.DB.PV3.FK_LocalizedProductNames_Countries", "LocalizedProductNames");
			}
			set
			{
				if ((value != null))
				{
					((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<LocalizedProductName>("QuareTix.DB.PV3.FK_LocalizedProductNames_Countries", "LocalizedProductNames", value);
				}
			}
		}
		
		[DataMember()]
		[EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_NotAvailableProducts_Countries", "NotAvailableProducts")]
		[XmlIgnore]
		[SoapIgnore]
		public EntityCollection<NotAvailableProduct> NotAvailableProducts
		{
			get
			{
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<NotAvailableProduct>("QuareTix.DB.PV3.FK_NotAvailableProducts_Countries", "NotAvailableProducts");
			}
			set
			{
				if ((value != null))
				{
					((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<NotAvailableProduct>("QuareTix.DB.PV3.FK_NotAvailableProducts_Countries", "NotAvailableProducts", value);
				}
			}
		}
		
		[DataMember()]
		[EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_Countries_Tariffs", "Tariff")]
		[XmlIgnore]
		[SoapIgnore]
		public EntityCollection<Tariff> Tariffs
		{
			get
			{
				// The role name here is the singular Tariff although the property is plural;
				// States and UtilityCompanies follow the same pattern, so take role names from the
				// model rather than from property names.
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<Tariff>("QuareTix.DB.PV3.FK_Countries_Tariffs", "Tariff");
			}
			set
			{
				if ((value != null))
				{
					((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<Tariff>("QuareTix.DB.PV3.FK_Countries_Tariffs", "Tariff", value);
				}
			}
		}
		
		[DataMember()]
		[EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_Countries_States", "State")]
		[XmlIgnore]
		[SoapIgnore]
		public EntityCollection<State> States
		{
			get
			{
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<State>("QuareTix.DB.PV3.FK_Countries_States", "State");
			}
			set
			{
				if ((value != null))
				{
					((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<State>("QuareTix.DB.PV3.FK_Countries_States", "State", value);
				}
			}
		}
  		[DataMember()]
		[EdmRelationshipNavigationProperty("QuareTix.DB.PV3", "FK_Countries_UtilityCompanies", "UtilityCompany")]
		[XmlIgnore]
		[SoapIgnore]
		public EntityCollection<UtilityCompany> UtilityCompanies
		{
			get
			{
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<UtilityCompany>("QuareTix.DB.PV3.FK_Countries_UtilityCompanies", "UtilityCompany");
			}
			set
			{
				if ((value != null))
				{
					((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<UtilityCompany>("QuareTix.DB.PV3.FK_Countries_UtilityCompanies", "UtilityCompany", value);
				}
			}
		}

		public override string ToString()
		{
		    // Returns the Name column directly, so the result is null whenever no name has been
		    // assigned.
		    return Name;
		}

    	public int CompareTo(ICountry other)
    	{
    	    // Orders by Name using string.CompareTo, which is culture-sensitive. For example,
    	    // comparing Austria against Brazil yields a negative number, so Austria sorts first.
    	    // ID and the code columns play no part, so two countries with equal names compare as
    	    // 0.
    	    return Name.CompareTo(other.Name);
    	}
	}
}
