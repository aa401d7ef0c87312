using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AF3 RID: 2803
    public interface IDbTarifEditView<T>
    {
        // Token: 0x1700118D RID: 4493
        // (get) Token: 0x06006DF9 RID: 28153
        // (set) Token: 0x06006DFA RID: 28154
        DbBasicTarifEditViewModel BasicTarifEditViewModel { get; set; }

        // Token: 0x1700118E RID: 4494
        // (get) Token: 0x06006DFC RID: 28156
        // (set) Token: 0x06006DFD RID: 28157
        T ViewModel { get; set; }

        // Token: 0x06006DFE RID: 28158
        void Initialize();
    }
}
