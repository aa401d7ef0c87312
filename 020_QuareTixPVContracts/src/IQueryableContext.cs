using System.Data.Objects;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B09 RID: 2825
    public interface IQueryableContext
    {
        // Token: 0x06006F2E RID: 28462
        IObjectSet<TEntity> CreateObjectSet<TEntity>() where TEntity : class, new();
    }
}
