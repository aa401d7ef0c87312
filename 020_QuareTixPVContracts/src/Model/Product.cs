/*
 * Maps a product row of the "QuareTix.DB.PV3" entity model onto an Entity Framework EntityObject
 * that can also travel through DataContract serialization, with the listed product subtypes
 * declared as known types. Each mapped scalar property keeps its value in a private backing field,
 * and its setter surrounds the write with ReportPropertyChanging and ReportPropertyChanged so the
 * object context can track the change. Navigation properties hold no fields of their own; they
 * read and write through the RelationshipManager, keyed by association and role names that must
 * match the model. IsAvailable is derived from Discontinued rather than stored, and _Company and
 * GetObject expose the entity through interface-typed members.
 */
using System;
using System.Data.EntityClient;
using System.Data.Objects;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;
using System.ComponentModel;
using System.Xml.Serialization;
using QuareTix.PV.Contracts;


namespace QuareTix.PV.Contracts.Model
{
	#region Entities

	/// <summary>
	/// No Metadata Documentation available.
	/// </summary>
	[KnownType(typeof(Products_Generator))]
	[KnownType(typeof(Products_PVBatterieSystem))]
	[KnownType(typeof(Products_PVBattery))]
	[KnownType(typeof(Products_PVInvBidirectional))]
	[KnownType(typeof(Products_PVInvGridConn))]
	[KnownType(typeof(Products_PVModule))]
	[DataContract(IsReference=true, Namespace="")]
	[Serializable()]
	[EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV3", Name="Product")]
	public class Product :EntityObject, IProduct
	{

		/// <summary>
		/// Create a new Product object.
		/// </summary>
		public static Product CreateProduct(global::System.Guid id, global::System.String name, global::System.DateTime createdAt, global::System.DateTime updatedAt)
		{
			// Sets only the four non-nullable scalars; the nullable properties such as Version or
			// Discontinued stay null and no relationships are set. Each assignment runs through
			// its property setter, so change reports fire even here.
			Product product = new Product();
			product.ID = id;
			product.Name = name;
			product.CreatedAt = createdAt;
			product.UpdatedAt = updatedAt;
			return product;
		}

		#region Primitive Properties

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
		[DataMember()]
		public global::System.Guid ID
		{
			get
			{
				return _ID;
			}
			set
			{
				// Only an actual change of the key is reported and stored, so assigning the same
				// Guid again leaves the tracked state untouched; the other setters below report on
				// every assignment.
				if (_ID != value)
				{
					ReportPropertyChanging("ID");
					_ID = StructuralObject.SetValidValue(value);
					ReportPropertyChanged("ID");
				}
			}
		}
		private global::System.Guid _ID;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public Nullable<global::System.Int32> Version
		{
			get
			{
				return _Version;
			}
			set
			{
				// The order matters: changing is reported before the field is written and changed
				// after, so the tracking side sees the old value first and the new one second.
				ReportPropertyChanging("Version");
				_Version = StructuralObject.SetValidValue(value);
				ReportPropertyChanged("Version");
			}
		}
		private Nullable<global::System.Int32> _Version;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
		[DataMember()]
		public global::System.String Name
		{
			get
			{
				return _Name;
			}
			set
			{
				ReportPropertyChanging("Name");
				// The false flag marks Name as non-nullable, so SetValidValue throws on null
				// instead of storing it; the factory method therefore needs a non-null name.
				_Name = StructuralObject.SetValidValue(value, false);
				ReportPropertyChanged("Name");
			}
		}
		private global::System.String _Name;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public global::System.String CreatedBy
		{
			get
			{
				return _CreatedBy;
			}
			set
			{
				ReportPropertyChanging("CreatedBy");
				// The true flag allows null, matching IsNullable=true on the attribute above.
				_CreatedBy = StructuralObject.SetValidValue(value, true);
				ReportPropertyChanged("CreatedBy");
			}
		}
		private global::System.String _CreatedBy;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
		[DataMember()]
		public global::System.DateTime CreatedAt
		{
			get
			{
				return _CreatedAt;
			}
			set
			{
				ReportPropertyChanging("CreatedAt");
				// CreatedAt is a non-nullable DateTime, so it holds a value even when never set; a
				// new instance starts at DateTime.MinValue unless the factory or a caller assigns
				// one.
				_CreatedAt = StructuralObject.SetValidValue(value);
				ReportPropertyChanged("CreatedAt");
			}
		}
		private global::System.DateTime _CreatedAt;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public global::System.String UpdatedBy
		{
			get
			{
				return _UpdatedBy;
			}
			set
			{
				ReportPropertyChanging("UpdatedBy");
				_UpdatedBy = StructuralObject.SetValidValue(value, true);
				ReportPropertyChanged("UpdatedBy");
			}
		}
		private global::System.String _UpdatedBy;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
		[DataMember()]
		public global::System.DateTime UpdatedAt
		{
			get
			{
				return _UpdatedAt;
			}
			set
			{
				ReportPropertyChanging("UpdatedAt");
				_UpdatedAt = StructuralObject.SetValidValue(value);
				ReportPropertyChanged("UpdatedAt");
			}
		}
		private global::System.DateTime _UpdatedAt;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public Nullable<global::System.Boolean> IsUserDefined
		{
			get
			{
				return _IsUserDefined;
			}
			set
			{
				ReportPropertyChanging("IsUserDefined");
				_IsUserDefined = StructuralObject.SetValidValue(value);
				ReportPropertyChanged("IsUserDefined");
			}
		}
		private Nullable<global::System.Boolean> _IsUserDefined;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public global::System.String ShortName
		{
			get
			{
				return _ShortName;
			}
			set
			{
				ReportPropertyChanging("ShortName");
				_ShortName = StructuralObject.SetValidValue(value, true);
				ReportPropertyChanged("ShortName");
			}
		}
		private global::System.String _ShortName;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		public Nullable<global::System.Boolean> IsAvailable
		{
		    get
		    {
		        // IsAvailable carries no Edm or DataMember attribute, so it is neither mapped nor
		        // serialized. The lifted negation maps Discontinued true to false, false to true
		        // and null to null.
		        return !this.Discontinued;
		    }
		    set
		    {
		        // Writing goes through the Discontinued setter, so change tracking fires on
		        // Discontinued; for example IsAvailable = true stores Discontinued = false, and
		        // null stores null.
		        this.Discontinued = !value;
		    }
		}
		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public Nullable<global::System.Boolean> Discontinued
		{
			get
			{
				return _Discontinued;
			}
			set
			{
				ReportPropertyChanging("Discontinued");
				_Discontinued = StructuralObject.SetValidValue(value);
				ReportPropertyChanged("Discontinued");
			}
		}
		private Nullable<global::System.Boolean> _Discontinued;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public Nullable<global::System.Boolean> IsCorrupted
		{
			get
			{
				return _IsCorrupted;
			}
			set
			{
				ReportPropertyChanging("IsCorrupted");
				_IsCorrupted = StructuralObject.SetValidValue(value);
				ReportPropertyChanged("IsCorrupted");
			}
		}
		private Nullable<global::System.Boolean> _IsCorrupted;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public Byte[] Graphic
		{
			get
			{
				// Unlike the other getters, which return their field directly, the array is read
				// through a StructuralObject helper, just as the setter writes through one.
				return StructuralObject.GetValidValue(_Graphic);
			}
			set
			{
				ReportPropertyChanging("Graphic");
				// Null is allowed here (flag true), so an entity may have no graphic at all.
				_Graphic = StructuralObject.SetValidValue(value, true);
				ReportPropertyChanged("Graphic");
			}
		}
		private Byte[] _Graphic;

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
		[DataMember()]
		public global::System.String Description
		{
			get
			{
				return _Description;
			}
			set
			{
				ReportPropertyChanging("Description");
				_Description = StructuralObject.SetValidValue(value, true);
				ReportPropertyChanged("Description");
			}
		}
		private global::System.String _Description;

		#endregion


		#region Navigation Properties

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[XmlIgnoreAttribute()]
		[SoapIgnore()]
		[DataMemberAttribute()]
		[EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_Products_CompanyID", "Companies")]
		public Company Company
		{
			get
			{
				// Resolves the reference by the association "FK_Products_CompanyID" and the role
				// "Companies"; Value is null until the related company is loaded or assigned.
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Company>("QuareTix.DB.PV3.FK_Products_CompanyID", "Companies").Value;
			}
			// Assigning Value re-points the relationship; both strings must match the model's
			// association and role names exactly, or the lookup fails.
			set
			{
				((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Company>("QuareTix.DB.PV3.FK_Products_CompanyID", "Companies").Value = value;
			}
		}
		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[BrowsableAttribute(false)]
		[DataMemberAttribute()]
		public EntityReference<Company> CompanyReference
		{
			get
			{
				// Returns the EntityReference itself rather than its Value, giving callers access
				// to the reference object and not just the related Company.
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<Company>("QuareTix.DB.PV3.FK_Products_CompanyID", "Companies");
			}
			set
			{
			    // A null value is ignored so the reference is never cleared this way; a non-null
			    // one is handed to InitializeRelatedReference, which lets a reference built
			    // elsewhere, such as one set through DataMember during deserialization, be
			    // attached.
			    if ((value != null)) 
			    {
			        ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<Company>("QuareTix.DB.PV3.FK_Products_CompanyID", "Companies", value);
			    }
			}
		}

		/// <summary>
		/// No Metdata Documentation available.
		/// </summary>
		[DataMemberAttribute()]
		[XmlIgnoreAttribute()]
		[SoapIgnore()]
		[EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_ExclusiveAvailableProducts_Products", "ExclusiveAvailableProducts")]
		public EntityCollection<ExclusiveAvailableProduct> ExclusiveAvailableProducts
		{
			get
			{
				// Returns the related collection for this association; the setter below only
				// initializes it and never replaces it with null.
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<ExclusiveAvailableProduct>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Products", "ExclusiveAvailableProducts");
			}
			set
			{
			    // As with the references, a null assignment is skipped, so the getter keeps
			    // returning a collection object.
			    if ((value != null)) 
			    {
			        ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<ExclusiveAvailableProduct>("QuareTix.DB.PV3.FK_ExclusiveAvailableProducts_Products", "ExclusiveAvailableProducts", value);
			    }
			}
		}

		/// <summary>
		/// No Metdata Documentation available.
		/// </summary>
		[XmlIgnoreAttribute()]
		[SoapIgnore()]
		[DataMemberAttribute()]
		[EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_LocalizedProductNames_Products", "LocalizedProductNames")]
		public EntityCollection<LocalizedProductName> LocalizedProductNames
		{
			get
			{
				// Same pattern as ExclusiveAvailableProducts, keyed by the
				// "FK_LocalizedProductNames_Products" association.
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<LocalizedProductName>("QuareTix.DB.PV3.FK_LocalizedProductNames_Products", "LocalizedProductNames");
			}
			set
			{
			    if ((value != null)) 
			    {
			        ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<LocalizedProductName>("QuareTix.DB.PV3.FK_LocalizedProductNames_Products", "LocalizedProductNames", value);
			    }
			}
		}

		/// <summary>
		/// No Metdata Documentation available.
		/// </summary>
		[SoapIgnore()]
		[XmlIgnoreAttribute()]
		[DataMemberAttribute()]
		[EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_NotAvailableProducts_Products", "NotAvailableProducts")]
		public EntityCollection<NotAvailableProduct> NotAvailableProducts
		{
			get
			{
				// Same pattern, keyed by the "FK_NotAvailableProducts_Products" association.
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<NotAvailableProduct>("QuareTix.DB.PV3.FK_NotAvailableProducts_Products", "NotAvailableProducts");
			}
			set
			{
			    if ((value != null)) 
			    {
			        ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<NotAvailableProduct>("QuareTix.DB.PV3.FK_NotAvailableProducts_Products", "NotAvailableProducts", value);
			    }
			}
		}

		/// <summary>
		/// No Metdata Documentation available.
		/// </summary>
		[SoapIgnore()]
		[XmlIgnoreAttribute()]
		[DataMemberAttribute()]
		[EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_ProductCertificates_Products", "ProductCertificates")]
		public EntityCollection<ProductCertificate> ProductCertificates
		{
			get
			{
				// Same pattern, keyed by the "FK_ProductCertificates_Products" association.
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<ProductCertificate>("QuareTix.DB.PV3.FK_ProductCertificates_Products", "ProductCertificates");
			}
			set
			{
			    if ((value != null)) 
			    {
			        ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<ProductCertificate>("QuareTix.DB.PV3.FK_ProductCertificates_Products", "ProductCertificates", value);
			    }
			}
		}

		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[XmlIgnoreAttribute()]
		[SoapIgnore()]
		[DataMemberAttribute()]
		[EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV3", "FK_Products_ProductTypeID", "ProductTypes")]
		public ProductType ProductType
		{
			get
			{
				// Resolves ProductType through "FK_Products_ProductTypeID" and the "ProductTypes"
				// role; like Company, Value is null until loaded or assigned.
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<ProductType>("QuareTix.DB.PV3.FK_Products_ProductTypeID", "ProductTypes").Value;
			}
			set
			{
				((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<ProductType>("QuareTix.DB.PV3.FK_Products_ProductTypeID", "ProductTypes").Value = value;
			}
		}
		/// <summary>
		/// No Metadata Documentation available.
		/// </summary>
		[BrowsableAttribute(false)]
		[DataMemberAttribute()]
		public EntityReference<ProductType> ProductTypeReference
		{
			get
			{
				return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<ProductType>("QuareTix.DB.PV3.FK_Products_ProductTypeID", "ProductTypes");
			}
			set
			{
			    // Null is ignored here as well; a non-null reference is passed to
			    // InitializeRelatedReference.
			    if ((value != null)) 
			    {
			        ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<ProductType>("QuareTix.DB.PV3.FK_Products_ProductTypeID", "ProductTypes", value);
			    }
			}
		}

		/// <summary>
		/// Exposes Company through the IDBCompany interface type; reads return the same object the
		/// Company property returns.
		/// </summary>
		public IDBCompany _Company {
			get { return Company; }
			// The "as" cast yields null for any IDBCompany that is not a Company, so assigning
			// such an object clears the relationship instead of throwing.
			set { Company = value as Company; }
		}

		#endregion
		public object GetObject()
		{
            // Hands back the entity instance itself, typed as object, so a caller holding only the
            // interface can reach the concrete Product.
            return this;
		}
	}

	#endregion

}
