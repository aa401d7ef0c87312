namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B2C RID: 2860
    // (Invoke) Token: 0x06006FA1 RID: 28577
    public delegate void AlsavexShowHelp(object sender);
}
