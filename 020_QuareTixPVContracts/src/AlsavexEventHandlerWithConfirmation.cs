namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B2B RID: 2859
    // (Invoke) Token: 0x06006F9D RID: 28573
    public delegate void AlsavexEventHandlerWithConfirmation(object sender, AlsavexEventArgs ve, ref bool cancelAction);
}
