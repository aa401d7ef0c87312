using System;
using System.Linq;
using System.Linq.Expressions;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.DB
{
    /// <summary>
    /// Base of the query specifications: a filter expression that can be combined with &amp; and |.
    /// Combined filters stay plain expression trees (no Invoke), so LINQ to Entities can translate them.
    /// </summary>
    public abstract class Specification<TEntity> : ISpecification<TEntity> where TEntity : class, new()
    {
        public abstract Expression<Func<TEntity, bool>> SatisfiedBy();

        public static Specification<TEntity> operator &(Specification<TEntity> left, Specification<TEntity> right)
        {
            return new DirectSpecification<TEntity>(Combine(left.SatisfiedBy(), right.SatisfiedBy(), Expression.AndAlso));
        }

        public static Specification<TEntity> operator |(Specification<TEntity> left, Specification<TEntity> right)
        {
            return new DirectSpecification<TEntity>(Combine(left.SatisfiedBy(), right.SatisfiedBy(), Expression.OrElse));
        }

        // Needed with the operators so that "a && b" compiles the same as "a & b".
        public static bool operator true(Specification<TEntity> specification)
        {
            return false;
        }

        public static bool operator false(Specification<TEntity> specification)
        {
            return false;
        }

        private static Expression<Func<TEntity, bool>> Combine(Expression<Func<TEntity, bool>> left, Expression<Func<TEntity, bool>> right, Func<Expression, Expression, BinaryExpression> merge)
        {
            var parameter = left.Parameters[0];
            var rightBody = new ParameterReplacer(right.Parameters[0], parameter).Visit(right.Body);
            return Expression.Lambda<Func<TEntity, bool>>(merge(left.Body, rightBody), parameter);
        }

        private sealed class ParameterReplacer : ExpressionVisitor
        {
            private readonly ParameterExpression from;
            private readonly ParameterExpression to;

            public ParameterReplacer(ParameterExpression from, ParameterExpression to)
            {
                this.from = from;
                this.to = to;
            }

            protected override Expression VisitParameter(ParameterExpression node)
            {
                return node == from ? to : base.VisitParameter(node);
            }
        }
    }

    /// <summary>A specification given directly by its filter expression.</summary>
    public class DirectSpecification<TEntity> : Specification<TEntity> where TEntity : class, new()
    {
        private readonly Expression<Func<TEntity, bool>> matchingCriteria;

        public DirectSpecification(Expression<Func<TEntity, bool>> matchingCriteria)
        {
            if (matchingCriteria == null)
            {
                throw new ArgumentNullException("matchingCriteria");
            }
            this.matchingCriteria = matchingCriteria;
        }

        public override Expression<Func<TEntity, bool>> SatisfiedBy()
        {
            return matchingCriteria;
        }
    }

    /// <summary>The specification every entity satisfies; the start of a combined filter.</summary>
    public class TrueSpecification<TEntity> : Specification<TEntity> where TEntity : class, new()
    {
        public override Expression<Func<TEntity, bool>> SatisfiedBy()
        {
            return t => true;
        }
    }
}
