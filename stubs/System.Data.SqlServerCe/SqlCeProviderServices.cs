// Replacement of SQL Server Compact (System.Data.SqlServerCe) over Mono.Data.Sqlite.
// Entity Framework provider services: the manifest and the SQL of each command tree come from System.Data.Entity's
// own SqlClient provider (SQL Server 2005 dialect, close to SQL Compact's); the SQL is then translated to SQLite.
using System.Collections.Generic;
using System.Data.Common;
using System.Data.Common.CommandTrees;
using System.Data.Metadata.Edm;
using System.Reflection;

namespace System.Data.SqlServerCe
{
    internal sealed class SqlCeProviderServices : DbProviderServices
    {
        internal static readonly SqlCeProviderServices Instance = new SqlCeProviderServices();

        private static readonly DbProviderServices SqlServices = (DbProviderServices)typeof(DbProviderServices).Assembly
            .GetType("System.Data.SqlClient.SqlProviderServices", true)
            .GetField("Instance", BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Static)
            .GetValue(null);

        // Internal in .NET 4's System.Data.Entity.
        private static readonly PropertyInfo WorkspaceProperty = typeof(DbCommandTree).GetProperty("MetadataWorkspace", BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);

        protected override string GetDbProviderManifestToken(DbConnection connection)
        {
            return "4.0";
        }

        protected override DbProviderManifest GetDbProviderManifest(string manifestToken)
        {
            // The token is ignored and SqlClient's SQL Server 2005 manifest is returned, so Entity
            // Framework sees SQL Server's store types and facets. SQL Server Compact's own
            // provider returns a manifest with its own, narrower set of types.
            return SqlServices.GetProviderManifest("2005");
        }

        protected override DbCommandDefinition CreateDbCommandDefinition(DbProviderManifest providerManifest, DbCommandTree commandTree)
        {
            DbCommand sqlCommand = SqlServices.CreateCommandDefinition(providerManifest, commandTree).CreateCommand();
            var command = new SqlCeCommand(sqlCommand.CommandText)
            {
                CommandType = sqlCommand.CommandType,
                ExpectedTypes = ResultTypes(commandTree),
                Schemas = StoreSchemas(WorkspaceProperty?.GetValue(commandTree, null) as MetadataWorkspace),
            };
            foreach (DbParameter p in sqlCommand.Parameters)
                command.Parameters.Add(new SqlCeParameter(p.ParameterName, p.Value) { Direction = p.Direction, IsNullable = p.IsNullable, Size = p.Size, DbType = p.DbType });
            return new Definition(command);
        }

        /// <summary>CLR types of the columns a query (or the returning part of an insert/update) gives.</summary>
        private static Type[] ResultTypes(DbCommandTree tree)
        {
            TypeUsage type = null;
            if (tree is DbQueryCommandTree query)
                type = query.Query.ResultType;
            else if (tree is DbInsertCommandTree insert && insert.Returning != null)
                type = insert.Returning.ResultType;
            else if (tree is DbUpdateCommandTree update && update.Returning != null)
                type = update.Returning.ResultType;
            if (type?.EdmType is CollectionType collection)
                type = collection.TypeUsage;
            if (!(type?.EdmType is RowType row))
                return null;
            var result = new Type[row.Properties.Count];
            for (int i = 0; i < result.Length; i++)
                result[i] = (row.Properties[i].TypeUsage.EdmType as PrimitiveType)?.ClrEquivalentType;
            return result;
        }

        /// <summary>The schemas the store model names (an entity set's Schema, else its container's name): SQLite has none.</summary>
        private static ICollection<string> StoreSchemas(MetadataWorkspace workspace)
        {
            var schemas = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            if (workspace == null)
                return schemas;
            foreach (var container in workspace.GetItems<EntityContainer>(DataSpace.SSpace))
            {
                schemas.Add(container.Name);
                foreach (var set in container.BaseEntitySets)
                    if (set.MetadataProperties.TryGetValue("Schema", false, out var schema) && schema.Value is string name && name.Length > 0)
                        schemas.Add(name);
            }
            return schemas;
        }

        private sealed class Definition : DbCommandDefinition
        {
            public Definition(DbCommand prototype) : base(prototype)
            {
            }
        }
    }
}
