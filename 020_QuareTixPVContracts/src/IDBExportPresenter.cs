namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AD4 RID: 2772
    public interface IDBExportPresenter
    {
        // Token: 0x170010FB RID: 4347
        // (get) Token: 0x06006C4C RID: 27724
        // (set) Token: 0x06006C4D RID: 27725
        string Directory { get; set; }

        // Token: 0x06006C4E RID: 27726
        void ExportFile();
    }
}
