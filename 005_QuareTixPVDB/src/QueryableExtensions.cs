/*
 * Lets callers ask for related entities on any IQueryable by choosing on its runtime type: an
 * Entity Framework ObjectQuery uses its own Include, while an InMemoryObjectSet records the path.
 * The lambda overload turns a single-level member access into its name and passes that to the
 * string overload. The IncludeMany variants fold a list through Include in list order, feeding
 * each result into the next call.
 */
using System;
using System.Collections.Generic;
using System.Data.Objects;
using System.Linq;
using System.Linq.Expressions;

namespace QuareTix.PV.DB
{
    public static class QueryableExtensions
    {
        public static IQueryable<T> Include<T>(this IQueryable<T> queryable, string path)
            where T : class
        {
            if (String.IsNullOrEmpty(path))
            {
                throw new ArgumentNullException("path");
            }

            // ObjectQuery.Include returns a new query, so the result must be used rather than the
            // original.
            var objectQuery = queryable as ObjectQuery<T>;
            if (objectQuery != null)
            {
                return objectQuery.Include(path);
            }

            var objectSet = queryable as InMemoryObjectSet<T>;
            return objectSet.Include(path);
        }

        public static IQueryable<T> Include<T>(this IQueryable<T> queryable, Expression<Func<T, object>> path)
            where T : class, new()
        {
            if (path == null)
            {
                throw new ArgumentNullException("path");
            }

            var memberExpression = path.Body as MemberExpression;
            // Accepts only direct members of the lambda parameter: 'e => e.Slave' yields "Slave",
            // while 'e => e.Slave.Name' is rejected because its inner expression is a member
            // access. A value-type member is boxed to object, so its body is a conversion and is
            // rejected too.
            if (memberExpression == null || !(memberExpression.Member.DeclaringType.IsAssignableFrom(typeof(T))) || memberExpression.Expression.NodeType != ExpressionType.Parameter)
            {
                throw new ArgumentException(@"The include path expression must refer to a member of the entity, e.g. 'e => e.Slave'");
            }

            return Include(queryable, memberExpression.Member.Name);
        }

        public static IQueryable<T> IncludeMany<T>(this IQueryable<T> queryable, List<Expression<Func<T, object>>> includes)
            where T : class, new()
        {
            // An empty list returns the queryable unchanged; [e => e.A, e => e.B] becomes
            // queryable.Include("A").Include("B").
            return includes.Aggregate(queryable, (current, expression) => current.Include(expression));
        }

        public static IQueryable<T> IncludeMany<T>(this IQueryable<T> queryable, List<string> includes)
            where T : class, new()
        {
            return includes.Aggregate(queryable, (current, c) => current.Include(c));
        }
    }
}
