namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B2D RID: 2861
    // (Invoke) Token: 0x06006FA5 RID: 28581
    public delegate void AlsavexUpdateEventHandler(object sender, AlsavexUpdateEventArgs ve);
}
