namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B0E RID: 2830
    public interface IRow
    {
        // Token: 0x170011EB RID: 4587
        // (get) Token: 0x06006F4E RID: 28494
        // (set) Token: 0x06006F4F RID: 28495
        string Text1 { get; set; }

        // Token: 0x170011EC RID: 4588
        // (get) Token: 0x06006F51 RID: 28497
        // (set) Token: 0x06006F52 RID: 28498
        string Text2 { get; set; }
    }
}
