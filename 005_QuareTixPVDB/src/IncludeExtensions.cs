/*
 * Turns a typed lambda into an Entity Framework include string: MemberPathCollector gathers the
 * properties along the path, outermost first, and they are joined with dots and passed to Include.
 */
using System;
using System.Collections.Generic;
using System.Data.Objects;
using System.Linq;
using System.Linq.Expressions;
using System.Text;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.DB
{
    internal static class IncludeExtensions
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static ObjectQuery<T> IncludePath<T>(this ObjectQuery<T> query, Expression<Func<T, object>> path)
        {
            var identities = new List<System.Reflection.PropertyInfo>();
            MemberPathCollector.CollectMemberPath(path, identities);

            StringBuilder sbInclude = new StringBuilder();
            // Empty for the first name so the path has no leading dot; for a => a.Owner.Address
            // the loop builds "Owner.Address".
            String prefix = "";
            foreach (var member in identities)
            {
                sbInclude.Append(prefix);
                sbInclude.Append(member.Name);
                prefix = ".";
            }

            return query.Include(sbInclude.ToString());
        }
    }
}
