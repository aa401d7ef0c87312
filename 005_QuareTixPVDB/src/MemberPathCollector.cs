using System;
using System.Collections.Generic;
using System.Data.Objects;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.DB
{
    /// <summary>
    /// Collects the chain of navigation properties of a C# lambda expression, so that Entity Framework
    /// include paths can be strongly typed. I.e., no more magic strings.
    /// </summary>
    /// <example>
    /// // Gets all accounts with attached sites.
    /// IQueryable<Account> accounts = context.Accounts.IncludePath(a => a.Sites);
    /// </example>
    internal static class MemberPathCollector
    {
         /// <summary>
         /// Walks the expression depth first, so members are appended outermost-last: for a =&gt;
         /// a.Sites.Account the list becomes Sites, Account.
         /// </summary>
         [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void CollectMemberPath(Expression c, IList<PropertyInfo> members)
        {
            if (c.NodeType == ExpressionType.Lambda)
            {
                // The lambda wrapper is unwrapped and its parameter adds nothing, which ends the
                // recursion at the root.
                CollectMemberPath(((LambdaExpression)c).Body, members);
            }
            else if (c.NodeType == ExpressionType.MemberAccess)
            {
                var memberExpression = (MemberExpression)c;
                // Recursing into the owner before adding the member keeps the list ordered from
                // the root parameter outward.
                CollectMemberPath(memberExpression.Expression, members);
                // Fields or other non-property members make this cast throw InvalidCastException.
                members.Add((PropertyInfo)memberExpression.Member);
            }
            else if (c.NodeType == ExpressionType.Call)
            {
                var methodCallExpression = (MethodCallExpression)c;
                // Only static calls such as extension methods are followed; their arguments are
                // walked as if they were part of the path.
                if (!methodCallExpression.Method.IsStatic)
                    throw new InvalidOperationException(Strings.only_supports_static_methods);
                // Every argument is walked, so a call with several member arguments adds all their
                // members to the same list in argument order.
                foreach (var argument in methodCallExpression.Arguments)
                    CollectMemberPath(argument, members);
            }
            else if (c.NodeType == ExpressionType.Parameter)
            {
                // Do nothing
                return;
            }
            else
            {
                // Any other node, such as a constant or a conversion, is rejected with the same
                // message as an instance call.
                throw new InvalidOperationException(Strings.only_supports_static_methods);
            }
        }
    }
}
