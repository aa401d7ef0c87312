namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AD5 RID: 2773
    public interface IDBExportView
    {
        // Token: 0x06006C4F RID: 27727
        int OverrideConfirmation(string filename);

        // Token: 0x06006C50 RID: 27728
        void ShowDialog();

        // Token: 0x06006C51 RID: 27729
        void ShowError();

        // Token: 0x06006C52 RID: 27730
        void ShowMessage(string message);
    }
}
