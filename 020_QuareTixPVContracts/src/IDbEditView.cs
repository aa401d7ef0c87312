namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AEB RID: 2795
    public interface IDbEditView<T>
    {
        // Token: 0x17001174 RID: 4468
        // (get) Token: 0x06006DA4 RID: 28068
        // (set) Token: 0x06006DA5 RID: 28069
        T ViewModel { get; set; }

        // Token: 0x06006DA6 RID: 28070
        void Initialize();
    }
}
