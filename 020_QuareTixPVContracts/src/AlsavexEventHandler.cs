namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B2A RID: 2858
    // (Invoke) Token: 0x06006F99 RID: 28569
    public delegate void AlsavexEventHandler(object sender, AlsavexEventArgs ve);
}
