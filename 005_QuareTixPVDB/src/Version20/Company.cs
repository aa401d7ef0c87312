/*
 * Defines an Entity Framework entity for a manufacturer. Each scalar column is a private field
 * behind a property whose setter runs a fixed sequence: a partial Changing hook, a change-tracking
 * report, the validated assignment, a changed report, and a partial Changed hook. The Products
 * property has no field and reaches the related products through the entity's relationship
 * manager. CreateCompany fills the non-nullable columns. The DataContract attributes let
 * DataContractSerializer write the entity, including its products, with object references kept.
 */
namespace QuareTix.PV.DB.Version20
{
    using System;
    using System.ComponentModel;
    using System.ComponentModel.DataAnnotations;
    using System.Data.Objects.DataClasses;
    using System.Runtime.Serialization;
    using System.Xml.Serialization;
    using QuareTix.PV.Contracts;
    using QuareTix.PV.Contracts.Model;

    /// <summary>
    /// a manufacturer with its products
    /// </summary>
    [Serializable]
    [DataContract(IsReference = true)]
    [EdmEntityTypeAttribute(NamespaceName = "QuareTix.DB.PV", Name = "Company")]
    public partial class Company : EntityObject, IDBCompany {
        /// <summary>
        /// converts the instance to a string representation
        /// </summary>
        /// <returns>the instance represented as string</returns>
        public override string ToString() {
            // Returns Name unchanged, and the Name setter never stores null. On an instance whose
            // Name was never assigned, the field still holds its default, so this returns null.
            return this.Name;
        }

        /// <summary>
        /// gets the instance
        /// </summary>
        /// <returns>the instance</returns>
        public object GetObject() {
            // Returns this same instance typed as object; no new object is built.
            return this;
        }

        /// <summary>
        /// Create a new Company object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        /// <param name="createdAt">Initial value of the CreatedAt property.</param>
        /// <param name="createdBy">Initial value of the CreatedBy property.</param>
        public static Company CreateCompany(global::System.Guid id, global::System.String name, global::System.DateTime updatedAt, global::System.DateTime createdAt, global::System.String createdBy) {
            // Goes through the property setters, so every value gets validation and change
            // notification. A null name or createdBy is rejected by the non-nullable string check
            // in the Name and CreatedBy setters. IsUserDefined, Version, Description, ShortName,
            // Webseite and UpdatedBy stay null.
            return new Company {
                ID = id,
                Name = name,
                UpdatedAt = updatedAt,
                CreatedAt = createdAt,
                CreatedBy = createdBy
            };
        }
        /// <summary>
        /// Entity key column: EntityKeyProperty marks it as the key and IsNullable = false forbids
        /// null. As a Guid it holds Guid.Empty until assigned.
        /// </summary>
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember]
        public global::System.Guid ID {
            get {
                return this._ID;
            }
            set {
                // Only a different value runs the hooks and notifications, so assigning the
                // current Guid again leaves the entity untouched. The other setters in this class
                // report a change even when the new value equals the old one.
                if (this._ID != value) {
                    this.OnIDChanging(value);
                    // Reporting before the write lets the change tracker see the old value, and
                    // ReportPropertyChanged after it completes the pair. The two calls must wrap
                    // the assignment in this order.
                    this.ReportPropertyChanging("ID");
                    this._ID = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                    this.ReportPropertyChanged("ID");
                    this.OnIDChanged();
                }
            }
        }
        private global::System.Guid _ID;
        /// <summary>
        /// Partial hooks that another part of this partial class may implement; with no
        /// implementation, the calls in the setter do nothing.
        /// </summary>
        partial void OnIDChanging(global::System.Guid value);
        partial void OnIDChanged();
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public global::System.Nullable<global::System.Boolean> IsUserDefined {
            get {
                return this._IsUserDefined;
            }
            set {
                this.OnIsUserDefinedChanging(value);
                this.ReportPropertyChanging("IsUserDefined");
                this._IsUserDefined = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("IsUserDefined");
                this.OnIsUserDefinedChanged();
            }
        }
        /// <summary>
        /// Null is allowed here, so the flag can hold a third state besides true and false.
        /// </summary>
        private global::System.Nullable<global::System.Boolean> _IsUserDefined;
        partial void OnIsUserDefinedChanging(global::System.Nullable<global::System.Boolean> value);
        partial void OnIsUserDefinedChanged();
        [DataMember]
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        public global::System.Nullable<global::System.Int32> Version {
            get {
                return this._Version;
            }
            set {
                this.OnVersionChanging(value);
                this.ReportPropertyChanging("Version");
                this._Version = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Version");
                this.OnVersionChanged();
            }
        }
        private global::System.Nullable<global::System.Int32> _Version;
        partial void OnVersionChanging(global::System.Nullable<global::System.Int32> value);
        partial void OnVersionChanged();
        [DataMember]
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        public global::System.String Name {
            get {
                return this._Name;
            }
            set {
                this.OnNameChanging(value);
                this.ReportPropertyChanging("Name");
                // Passing false makes SetValidValue reject null, which makes Name required. An
                // empty string still passes this check.
                this._Name = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, false);
                this.ReportPropertyChanged("Name");
                this.OnNameChanged();
            }
        }
        private global::System.String _Name;
        partial void OnNameChanging(global::System.String value);
        partial void OnNameChanged();
        [DataMember]
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        public global::System.String Description {
            get {
                return this._Description;
            }
            set {
                this.OnDescriptionChanging(value);
                this.ReportPropertyChanging("Description");
                // Passing true allows null, so Description, ShortName, Webseite and UpdatedBy may
                // be cleared to null, unlike Name and CreatedBy.
                this._Description = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("Description");
                this.OnDescriptionChanged();
            }
        }
        private global::System.String _Description;
        partial void OnDescriptionChanging(global::System.String value);
        partial void OnDescriptionChanged();
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        [DataMember]
        public global::System.DateTime UpdatedAt {
            get {
                return this._UpdatedAt;
            }
            set {
                this.OnUpdatedAtChanging(value);
                this.ReportPropertyChanging("UpdatedAt");
                // DateTime is a value type, so UpdatedAt and CreatedAt can never be null; one that
                // was never set holds DateTime.MinValue.
                this._UpdatedAt = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("UpdatedAt");
                this.OnUpdatedAtChanged();
            }
        }
        private global::System.DateTime _UpdatedAt;
        partial void OnUpdatedAtChanging(global::System.DateTime value);
        partial void OnUpdatedAtChanged();
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public global::System.String ShortName {
            get {
                return this._ShortName;
            }
            set {
                this.OnShortNameChanging(value);
                this.ReportPropertyChanging("ShortName");
                this._ShortName = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("ShortName");
                this.OnShortNameChanged();
            }
        }
        private global::System.String _ShortName;
        partial void OnShortNameChanging(global::System.String value);
        partial void OnShortNameChanged();
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public global::System.String Webseite {
            get {
                return this._Webseite;
            }
            set {
                this.OnWebseiteChanging(value);
                this.ReportPropertyChanging("Webseite");
                this._Webseite = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("Webseite");
                this.OnWebseiteChanged();
            }
        }
        private global::System.String _Webseite;
        partial void OnWebseiteChanging(global::System.String value);
        partial void OnWebseiteChanged();
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        [DataMember]
        public global::System.DateTime CreatedAt {
            get {
                return this._CreatedAt;
            }
            set {
                this.OnCreatedAtChanging(value);
                this.ReportPropertyChanging("CreatedAt");
                this._CreatedAt = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("CreatedAt");
                this.OnCreatedAtChanged();
            }
        }
        private global::System.DateTime _CreatedAt;
        partial void OnCreatedAtChanging(global::System.DateTime value);
        partial void OnCreatedAtChanged();
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public global::System.String UpdatedBy {
            get {
                return this._UpdatedBy;
            }
            set {
                this.OnUpdatedByChanging(value);
                this.ReportPropertyChanging("UpdatedBy");
                this._UpdatedBy = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("UpdatedBy");
                this.OnUpdatedByChanged();
            }
        }
        private global::System.String _UpdatedBy;
        partial void OnUpdatedByChanging(global::System.String value);
        partial void OnUpdatedByChanged();
        [DataMember]
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = false)]
        public global::System.String CreatedBy {
            get {
                return this._CreatedBy;
            }
            set {
                this.OnCreatedByChanging(value);
                this.ReportPropertyChanging("CreatedBy");
                this._CreatedBy = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, false);
                this.ReportPropertyChanged("CreatedBy");
                this.OnCreatedByChanged();
            }
        }
        private global::System.String _CreatedBy;
        partial void OnCreatedByChanging(global::System.String value);
        partial void OnCreatedByChanged();
        /// <summary>
        /// XmlIgnore and SoapIgnore keep the XML and SOAP serializers off this collection, while
        /// DataMember still lets DataContractSerializer include it. IsReference on the class lets a
        /// product that points back to its company refer to it instead of writing it again.
        /// </summary>
        [XmlIgnore]
        [SoapIgnore]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV", "FK_Products_CompanyID", "Products")]
        [DataMember]
        public EntityCollection<Product> Products {
            get {
                // There is no backing field: every read asks the relationship manager for the
                // Products end of FK_Products_CompanyID. The relationship name and role strings
                // must match the model.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<Product>("QuareTix.DB.PV.FK_Products_CompanyID", "Products");
            }
            set {
                // A null assignment is ignored and leaves the current collection in place. A
                // non-null collection is passed to InitializeRelatedCollection for this
                // relationship.
                if ((value != null)) {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<Product>("QuareTix.DB.PV.FK_Products_CompanyID", "Products", value);
                }
            }
        }
    }
}
