/*
 * Declares the attributes PetaPoco reads when mapping classes to tables: one limits a class to
 * explicitly marked columns, one excludes a property, one names a column, and one marks a column
 * that is read by queries but not written.
 */
namespace PetaPoco
{
    using System;
    using System.Dynamic;
    using System.Linq.Expressions;
    using System.Data.Common;
    using System.Runtime.CompilerServices;

    [AttributeUsage(AttributeTargets.Class)]
    public class ExplicitColumnsAttribute : System.Attribute
    {
    }

    [AttributeUsage(AttributeTargets.Property)]
    public class IgnoreAttribute : Attribute
    {
    }
    [AttributeUsage(AttributeTargets.Property)]
    public class ColumnAttribute : Attribute
    {
        public ColumnAttribute()
        {
        }

        public ColumnAttribute(string name)
        {
            this.Name = name;
        }

        /// <summary>
        /// Null when the parameterless constructor is used.
        /// </summary>
        public string Name { get; set; }
    }
    [AttributeUsage(AttributeTargets.Property)]
    public class ResultColumnAttribute : ColumnAttribute
    {
        public ResultColumnAttribute()
        {
        }

        public ResultColumnAttribute(string name)
            : base(name)
        {
        }
    }
}
