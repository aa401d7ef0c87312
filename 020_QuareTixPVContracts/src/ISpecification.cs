using System;
using System.Linq.Expressions;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B1B RID: 2843
    public interface ISpecification<TEntity> where TEntity : class, new()
    {
        // Token: 0x06006F61 RID: 28513
        Expression<Func<TEntity, bool>> SatisfiedBy();
    }
}
