using System;
using System.Linq.Expressions;
using System.Reflection.Emit;
using System.Data.Common;

namespace PetaPoco
{
    #region Attributes

    /// <summary>
    /// Specify that a POCO class should opt-in for auto-select generation
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class ExplicitColumnsAttribute : Attribute
    { }

    /// <summary>
    /// Specify that a POCO class should ignore a property for when using auto select
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class IgnoreAttribute : Attribute
    {
    }

    /// <summary>
    /// Specifies the name for a Column when using auto select
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class ColumnAttribute : Attribute
    {
        /// <summary>
        /// Without a name, Name stays null.
        /// </summary>
        public ColumnAttribute()
        {
        }
        public ColumnAttribute(string name)
        {
            Name = name;
        }
        /// <summary>
        /// Can also be set as a named argument, for example [Column(Name = "x")].
        /// </summary>
        public string Name
        {
            get;
            set;
        }
    }

    /// <summary>
    /// Specifies the name for a Column when using auto select
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class ResultColumnAttribute : ColumnAttribute
    {
        /// <summary>
        /// Derives from ColumnAttribute, so a lookup by the ColumnAttribute type also finds this
        /// attribute.
        /// </summary>
        public ResultColumnAttribute()
            : base()
        { }
        public ResultColumnAttribute(string name)
            : base(name)
        {
        }
    }

    /// <summary>
    /// Specifies the table name a POCO class
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class TableNameAttribute : Attribute
    {
        public TableNameAttribute(string tableName)
        {
            Value = tableName;
        }
        /// <summary>
        /// Fixed at construction; the private setter allows no change afterwards.
        /// </summary>
        public string Value { get; private set; }
    }

    /// <summary>
    /// Forces the AutoJoin behaviour on a POCO property
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class AutoJoinAttribute : Attribute
    {
    }

    #endregion

    #region AnsiString helper class
    /// <summary>
    /// Wraps a string as a separate type; Value is fixed at construction.
    /// </summary>
    public class AnsiString
    {
        public AnsiString(string str)
        {
            Value = str;
        }
        public string Value { get; private set; }
    }
    #endregion
}
