namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B22 RID: 2850
    public interface IUnitOfWork
    {
        // Token: 0x06006F7E RID: 28542
        void Commit();

        // Token: 0x06006F7F RID: 28543
        void CommitAndRefreshChanges();

        // Token: 0x06006F80 RID: 28544
        void RollbackChanges();
    }
}
