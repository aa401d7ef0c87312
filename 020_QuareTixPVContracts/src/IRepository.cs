using System;
using System.Collections.Generic;
using System.Linq.Expressions;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B0C RID: 2828
    public interface IRepository<TEntity> where TEntity : class, new()
    {
        // Token: 0x170011E8 RID: 4584
        // (get) Token: 0x06006F3B RID: 28475
        IContext StoreContext { get; }

        // Token: 0x06006F3C RID: 28476
        void Add(TEntity item);

        // Token: 0x06006F3D RID: 28477
        void Attach(TEntity item);

        // Token: 0x06006F40 RID: 28480
        IEnumerable<TEntity> GetAll();

        // Token: 0x06006F41 RID: 28481
        IEnumerable<TEntity> GetBySpec(ISpecification<TEntity> specification);

        // Token: 0x06006F42 RID: 28482
        IEnumerable<TEntity> GetFilteredElements(Expression<Func<TEntity, bool>> filter);

        // Token: 0x06006F43 RID: 28483
        IEnumerable<TEntity> GetFilteredElements<TS>(Expression<Func<TEntity, bool>> filter, int pageIndex, int pageCount, Expression<Func<TEntity, TS>> orderByExpression, bool ascending);

        // Token: 0x06006F44 RID: 28484
        IEnumerable<TEntity> GetPagedElements<TS>(int pageIndex, int pageCount, Expression<Func<TEntity, TS>> orderByExpression, bool ascending);

        // Token: 0x06006F45 RID: 28485
        IEnumerable<TEntity> GetPagedElements<TS>(int pageIndex, int pageCount, Expression<Func<TEntity, TS>> orderByExpression, ISpecification<TEntity> specification, bool ascending);

        // Token: 0x06006F46 RID: 28486
        void Modify(TEntity item);

        // Token: 0x06006F47 RID: 28487
        void Remove(TEntity item);

        // Token: 0x06006F48 RID: 28488
        IEnumerable<TEntity> GetAll(List<string> includedReferences);
    }
}
