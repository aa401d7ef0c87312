namespace PetaPoco
{
    using System;
    using System.Reflection;

    public interface IMapper
    {
        /// <summary>
        /// Fills the given TableInfo for type t rather than returning a new one.
        /// </summary>
        void GetTableInfo(Type t, TableInfo ti);

        /// <summary>
        /// The return value says whether the property is mapped. columnName and resultColumn are
        /// passed by ref so the mapper can change them.
        /// </summary>
        bool MapPropertyToColumn(PropertyInfo pi, ref string columnName, ref bool resultColumn);

        Func<object, object> GetFromDbConverter(PropertyInfo pi, Type SourceType);

        /// <summary>
        /// Converts values going to the database, chosen by their source type only.
        /// </summary>
        Func<object, object> GetToDbConverter(Type SourceType);
    }

    /// <summary>
    /// Extended version of IMapper interface that supports mapping fields as well as properties
    /// and provides conversion to requested destination type parameter.
    /// In addition to mapping properties, this mapper type is used to grab
    /// a conversion function that converts the database type into the requested destination type.
    /// For example, a column could be of type varchar in the database, but the
    /// POCO could represent the column as an Enum. By using this interface,
    /// PetaPoco can support the necessary conversions if they are registered
    /// in the mapper.
    /// </summary>
    public interface IMapper2 : IMapper
    {
        Func<object, object> GetFromDbConverter(Type DestType, Type SourceType);
    }
}
