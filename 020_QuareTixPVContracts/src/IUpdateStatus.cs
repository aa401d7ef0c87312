namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B23 RID: 2851
    public interface IUpdateStatus
    {
        // Token: 0x06006F82 RID: 28546
        void UpdateStatus();
    }
}
