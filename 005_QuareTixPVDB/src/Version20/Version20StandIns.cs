using System.Data.Objects;

namespace QuareTix.PV.DB.Version20
{
    /// <summary>Query fragments of the 2.x Access import (the value goes in by String.Format).</summary>
    internal static class QueryFilter
    {
        internal const string _FILTER_IS_USER_DATENSATZ = "{0}";
    }

    /// <summary>Constructor of the 2.x product model context (its generated half was absent).</summary>
    public partial class PVEntities
    {
        public PVEntities(string connectionString)
            : base(connectionString, "PVEntities")
        {
        }
    }
}

namespace LocalizedStrings
{
    /// <summary>
    /// Stand-in for the obfuscator's string table that Version20/PV_Module.cs and Product.v2.cs call
    /// (its code is absent). The strings are not decoded: each number gives an opaque placeholder.
    /// </summary>
    internal static class ResourceStrings
    {
        internal static string GetString(int id)
        {
            return "S" + id;
        }
    }
}
