using System;
using System.Collections.Generic;
using System.Linq.Expressions;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AF8 RID: 2808
    public interface IFavoritesSpecification<TEntity> where TEntity : class, new()
    {
        // Token: 0x17001197 RID: 4503
        // (get) Token: 0x06006E2E RID: 28206
        // (set) Token: 0x06006E2F RID: 28207
        List<Guid> FavoritesItemsList { get; set; }
    }
}
