/*
 * Defines an Entity Framework ObjectContext entity keyed by a Guid, holding a name, description,
 * audit fields, a day count, a sampling interval and raw values as a byte array. Each property
 * setter wraps the field write in ReportPropertyChanging and ReportPropertyChanged so the owning
 * context's change tracker records the edit. NoOfValues derives the expected number of samples
 * from NumberOfDays and Intervall. CreateImportedConsumption fills only the non-nullable members.
 */
using System;
using System.Data.Common;
using System.Data.EntityClient;
using System.Data.Objects;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace QuareTix.PV.Contracts.Model
{
    /// <summary>
    /// IsReference = true keeps object identity and cycles when serialized through a data contract;
    /// the EDM attribute ties this type to the ImportedConsumption entity in the QuareTix.PV.DB
    /// model.
    /// </summary>
    [Serializable]
    [DataContractAttribute(IsReference = true, Namespace = "")]
    [EdmEntityTypeAttribute(NamespaceName = "QuareTix.PV.DB", Name = "ImportedConsumption")]
    public class ImportedConsumption : EntityObject
    {
        /// <summary>
        /// Treats Intervall as minutes per sample: 365 days at 15 gives 365*24*60/15 = 35040, and
        /// 365 days at 60 gives 365*24 = 8760. Both nullable values are read with .Value, so a null
        /// in either throws InvalidOperationException, and an Intervall of 0 throws
        /// DivideByZeroException.
        /// </summary>
        public int NoOfValues
        {
            get
            {

                // The 60 branch gives the same result as the general formula, since 1440/60 = 24.
                // For other intervals integer division drops any remainder; for example, 1 day at
                // 7 minutes gives 1440/7 = 205.
                return (Intervall.Value == 60 ? NumberOfDays.Value * 24 : NumberOfDays.Value * 24 * 60 / Intervall.Value);
            }
        }

        /// <summary>
        /// Create a new ImportedConsumption object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="createdAt">Initial value of the CreatedAt property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>

        public static ImportedConsumption CreateImportedConsumption(global::System.Guid id, global::System.String name, global::System.DateTime createdAt, global::System.DateTime updatedAt)
        {
            // Sets only the four members declared non-nullable. Every other property keeps its
            // default, which is null for the nullable ones. Each assignment raises the change
            // notifications.
            ImportedConsumption importedConsumption = new ImportedConsumption();
            importedConsumption.ID = id;
            importedConsumption.Name = name;
            importedConsumption.CreatedAt = createdAt;
            importedConsumption.UpdatedAt = updatedAt;
            return importedConsumption;
        }
        #region Primitive Properties

        /// <summary>
        /// EntityKeyProperty = true makes ID the entity key that the context uses to identify the
        /// object.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty = true, IsNullable = false)]
        [DataMemberAttribute()]
        public global::System.Guid ID
        {
            get
            {
                return _ID;
            }
            set
            {
                // Only this setter skips notification when the value is unchanged. The other
                // setters report a change even when the same value is assigned.
                if (_ID != value)
                {
                    ReportPropertyChanging("ID");
                    _ID = StructuralObject.SetValidValue(value);
                    ReportPropertyChanged("ID");
                }
            }
        }
        private global::System.Guid _ID;

        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Int32> Version
        {
            get
            {
                return _Version;
            }
            set
            {
                // The Changing call has to come before the field write and the Changed call after
                // it, so the tracker sees the old value and then the new one.
                ReportPropertyChanging("Version");
                _Version = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Version");
            }
        }
        private Nullable<global::System.Int32> _Version;

        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = false)]
        [DataMemberAttribute()]
        public global::System.String Name
        {
            get
            {
                return _Name;
            }
            set
            {
                ReportPropertyChanging("Name");
                // Passing false marks Name as non-nullable, so assigning null raises an exception
                // instead of storing it.
                _Name = StructuralObject.SetValidValue(value, false);
                ReportPropertyChanged("Name");
            }
        }
        private global::System.String _Name;

        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = true)]
        [DataMemberAttribute()]
        public global::System.String Description
        {
            get
            {
                return _Description;
            }
            set
            {
                ReportPropertyChanging("Description");
                // Passing true lets Description hold null.
                _Description = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("Description");
            }
        }
        private global::System.String _Description;

        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = true)]
        [DataMemberAttribute()]
        public global::System.String CreatedBy
        {
            get
            {
                return _CreatedBy;
            }
            set
            {
                ReportPropertyChanging("CreatedBy");
                _CreatedBy = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("CreatedBy");
            }
        }
        private global::System.String _CreatedBy;

        /// <summary>
        /// As a non-nullable DateTime it falls back to DateTime.MinValue when it is never set.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = false)]
        [DataMemberAttribute()]
        public global::System.DateTime CreatedAt
        {
            get
            {
                return _CreatedAt;
            }
            set
            {
                ReportPropertyChanging("CreatedAt");
                _CreatedAt = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("CreatedAt");
            }
        }
        private global::System.DateTime _CreatedAt;

        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = true)]
        [DataMemberAttribute()]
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

        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = false)]
        [DataMemberAttribute()]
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

        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = true)]
        [DataMemberAttribute()]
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
        /// NoOfValues reads this with .Value, so leaving it null makes that property throw.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Int32> NumberOfDays
        {
            get
            {
                return _NumberOfDays;
            }
            set
            {
                ReportPropertyChanging("NumberOfDays");
                _NumberOfDays = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("NumberOfDays");
            }
        }
        private Nullable<global::System.Int32> _NumberOfDays;

        /// <summary>
        /// Read by NoOfValues as minutes per sample, where 60 means hourly values.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = true)]
        [DataMemberAttribute()]
        public Nullable<global::System.Int32> Intervall
        {
            get
            {
                return _Intervall;
            }
            set
            {
                ReportPropertyChanging("Intervall");
                _Intervall = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("Intervall");
            }
        }
        private Nullable<global::System.Int32> _Intervall;

        /// <summary>
        /// Holds the raw sample data. The property below wraps it in StructuralObject calls and
        /// change notifications.
        /// </summary>
        private global::System.Byte[] _Values;

        [EdmScalarPropertyAttribute(EntityKeyProperty = false, IsNullable = true)]
        [DataMemberAttribute()]
        public global::System.Byte[] Values
        {
            get
            {
                return StructuralObject.GetValidValue(_Values);
            }
            set
            {
                ReportPropertyChanging("Values");
                // Passing true lets Values be cleared to null.
                _Values = StructuralObject.SetValidValue(value, true);
                ReportPropertyChanged("Values");
            }
        }
        #endregion


    }
}
