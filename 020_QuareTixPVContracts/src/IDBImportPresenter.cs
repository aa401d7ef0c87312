namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AD6 RID: 2774
    public interface IDBImportPresenter
    {
        // Token: 0x170010FC RID: 4348
        // (get) Token: 0x06006C53 RID: 27731
        // (set) Token: 0x06006C54 RID: 27732
        string DefaultDir { get; set; }

        // Token: 0x170010FD RID: 4349
        // (get) Token: 0x06006C55 RID: 27733
        // (set) Token: 0x06006C56 RID: 27734
        string FileName { get; set; }

        // Token: 0x170010FE RID: 4350
        // (get) Token: 0x06006C57 RID: 27735
        string Filter { get; }

        // Token: 0x06006C58 RID: 27736
        void ImportFile();
    }
}
