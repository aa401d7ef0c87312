using System;
using System.Collections.Generic;
using System.Linq.Expressions;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B0B RID: 2827
    public interface IRepositoryEx<TEntity> : IRepository<TEntity> where TEntity : class, new()
    {
        // Token: 0x06006F34 RID: 28468
        void Modify(ICollection<TEntity> items);

        // Token: 0x06006F35 RID: 28469
        IEnumerable<TKEntity> GetAll<TKEntity>() where TKEntity : class, TEntity, new();

        // Token: 0x06006F36 RID: 28470
        IEnumerable<TKEntity> GetBySpec<TKEntity>(ISpecification<TKEntity> specification) where TKEntity : class, TEntity, new();

        // Token: 0x06006F37 RID: 28471
        IEnumerable<TK> GetPagedElements<TK, TS>(int pageIndex, int pageCount, Expression<Func<TK, TS>> orderByExpression, bool ascending) where TK : TEntity, new();

        // Token: 0x06006F38 RID: 28472
        IEnumerable<TEntity> GetFilteredElements<TS>(Expression<Func<TEntity, bool>> filter, Expression<Func<TEntity, TS>> orderByExpression, bool ascending);

        // Token: 0x06006F39 RID: 28473
        IEnumerable<TK> GetFilteredElements<TK>(Expression<Func<TK, bool>> filter) where TK : TEntity, new();

        // Token: 0x06006F3A RID: 28474
        IEnumerable<TK> GetFilteredElements<TK, TS>(Expression<Func<TK, bool>> filter, Expression<Func<TK, TS>> orderbyExpression, bool ascending) where TK : TEntity, new();
    }
}
