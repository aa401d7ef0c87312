using System;
using System.Data.Common;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000ABB RID: 2747
    public interface IContext : IUnitOfWork, IDisposable
    {
        // Token: 0x06006BFC RID: 27644
        void SetChanges<TEntity>(TEntity item) where TEntity : class, new();
    }
}
