namespace QuareTix.PV.Main.ProgramConfiguration
{
  using global::System;
  using global::System.Linq.Expressions;
  using global::QuareTix.PV.Main.Properties;

  public class ResourceHelper
  {
    /// <summary>Value and unit, e.g. "5.2 kWp".</summary>
    public const string ValueFormat = "{0} {1}";

    /// <summary>Caption and value with unit, e.g. "Power: 5.2 kWp".</summary>
    public const string CaptionAndValueFormat = "{0}: {1}";

    /// <summary>
    /// (TResources: the resource class as the caller's namespace names it, Properties.Resources or
    /// QuareTix.PV.Main.Resources, which derives from it.)
    /// Returns the localized string whose resource name equals the selected property name, e.g. r
    /// =&gt; r.Title looks up "Title". If the lambda is not a member access, member is null and
    /// this call throws.
    /// </summary>
    public static string GetString<TResources>(Expression<Func<TResources, object>> expression) where TResources : Resources
    {
      MemberExpression member = GetMemberExpression<TResources, object>(expression);

      return Resources.ResourceManager.GetString(member.Member.Name);
    }

    private static MemberExpression GetMemberExpression<T, TValue>(Expression<Func<T, TValue>> expression)
    {
      if (expression == null)
      {
        return null;
      }

      if (expression.Body is MemberExpression)
      {
        return (MemberExpression)expression.Body;
      }

      // Value-type properties reach the object-typed lambda boxed inside a Convert node, so the
      // operand is unwrapped.
      if (expression.Body is UnaryExpression)
      {
        Expression expression1 = ((UnaryExpression)expression.Body).Operand;

        if (expression1 is MemberExpression)
        {
          return (MemberExpression)expression1;
        }

        // For a method call such as r.Title.ToString(), the member it is called on is returned.
        if (expression1 is MethodCallExpression)
        {
          return ((MethodCallExpression)expression1).Object as MemberExpression;
        }
      }

      return null;
    }
  }
}
