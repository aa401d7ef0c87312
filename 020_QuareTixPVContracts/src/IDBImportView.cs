namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AD7 RID: 2775
    public interface IDBImportView
    {
        // Token: 0x170010FF RID: 4351
        // (set) Token: 0x06006C5A RID: 27738
        string Filter { set; }

        // Token: 0x17001100 RID: 4352
        // (get) Token: 0x06006C5B RID: 27739
        // (set) Token: 0x06006C5C RID: 27740
        string InitialDirectory { get; set; }

        // Token: 0x06006C5D RID: 27741
        void ShowDialog();

        // Token: 0x06006C5E RID: 27742
        void ShowError(string errorMsg);

        // Token: 0x06006C5F RID: 27743
        void ShowMessage(string errorMsg);
    }
}
