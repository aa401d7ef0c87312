/*
 * Defines an Entity Framework entity for a solar cell type, keyed by an integer ID, with optional
 * cell type text, an optional position, and the PV modules linked through FK_PV_Modules_CellType.
 * Scalar setters follow the same sequence as in Company: partial Changing hook, change-tracking
 * report, validated assignment, changed report, partial Changed hook. CreatePV_CellTyp sets only
 * the key. The modules collection is fetched from the relationship manager on every read.
 */
namespace QuareTix.PV.DB.Version20
{
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.Data.Objects;
    using System.Data.Objects.DataClasses;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.Serialization;
    using System.Xml.Serialization;
    using QuareTix.Common;
    using QuareTix.PV.Contracts;
    using QuareTix.PV.Contracts.Model;

    /// <summary>
    /// a solar cell type with the modules that use it
    /// </summary>
    [Serializable]
    [DataContract(IsReference = true)]
    [EdmEntityTypeAttribute(NamespaceName = "QuareTix.DB.PV", Name = "PV_CellTyp")]
    public partial class PV_CellTyp : EntityObject
    {
        /// <summary>
        /// converts the instance to a string representation
        /// </summary>
        /// <returns>the instance represented as string</returns>
        public override string ToString() {
            var cellTypes = new PVCellTypNames();
            return string.Empty;
        }

        /// <summary>
        /// Create a new PV_CellTyp object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        public static PV_CellTyp CreatePV_CellTyp(global::System.Int32 id)
        {
            // Only ID is required; CellType and Position stay null until set, since both are
            // declared nullable.
            return new PV_CellTyp {
                ID = id
            };
        }
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember]
        public global::System.Int32 ID {
            get {
                return this._ID;
            }
            set {
                // The equality guard means assigning the current ID skips both hooks and both
                // notifications. Any other value, for example changing 0 to 5, runs the full
                // sequence.
                if (this._ID != value) {
                    this.OnIDChanging(value);
                    this.ReportPropertyChanging("ID");
                    this._ID = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                    this.ReportPropertyChanged("ID");
                    this.OnIDChanged();
                }
            }
        }
        private global::System.Int32 _ID;
        partial void OnIDChanging(global::System.Int32 value);
        partial void OnIDChanged();
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public global::System.String CellType {
            get {
                return this._CellType;
            }
            set {
                this.OnCellTypeChanging(value);
                this.ReportPropertyChanging("CellType");
                // Passing true permits null, so CellType can be cleared; nothing here limits its
                // length or content.
                this._CellType = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("CellType");
                this.OnCellTypeChanged();
            }
        }
        private global::System.String _CellType;
        partial void OnCellTypeChanging(global::System.String value);
        partial void OnCellTypeChanged();
        [EdmScalarProperty(EntityKeyProperty = false, IsNullable = true)]
        [DataMember]
        public global::System.Nullable<global::System.Int32> Position {
            get {
                return this._Position;
            }
            set {
                this.OnPositionChanging(value);
                this.ReportPropertyChanging("Position");
                // Position is a nullable int, so null is a valid stored value distinct from 0.
                this._Position = global::System.Data.Objects.DataClasses.StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Position");
                this.OnPositionChanged();
            }
        }
        private global::System.Nullable<global::System.Int32> _Position;
        partial void OnPositionChanging(global::System.Nullable<global::System.Int32> value);
        partial void OnPositionChanged();
        [XmlIgnore]
        [SoapIgnore]
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV", "FK_PV_Modules_CellType", "PV_Modules")]
        [DataMember]
        public EntityCollection<PV_Module> PV_Modules
        {
            get
            {
                // Each read fetches the PV_Modules end of the relationship from the relationship
                // manager rather than from a field. The relationship name and role must match the
                // model for this to resolve.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedCollection<PV_Module>("QuareTix.DB.PV.FK_PV_Modules_CellType", "PV_Modules");
            }
            set
            {
                // A null assignment is ignored, so setting PV_Modules to null leaves the current
                // collection as it is. A non-null collection is passed to
                // InitializeRelatedCollection.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedCollection<PV_Module>("QuareTix.DB.PV.FK_PV_Modules_CellType", "PV_Modules", value);
                }
            }
        }
    }
}
