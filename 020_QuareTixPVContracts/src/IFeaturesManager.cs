namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AF9 RID: 2809
    public interface IFeaturesManager
    {
        // Token: 0x17001198 RID: 4504
        // (get) Token: 0x06006E30 RID: 28208
        bool WithTariffUpdate { get; }

        // Token: 0x17001199 RID: 4505
        // (get) Token: 0x06006E32 RID: 28210
        bool WithBatterieUpdate { get; }

        // Token: 0x1700119A RID: 4506
        // (get) Token: 0x06006E34 RID: 28212
        bool WithBatterieInvUpdate { get; }

        // Token: 0x1700119B RID: 4507
        // (get) Token: 0x06006E35 RID: 28213
        bool WithGeneratorUpdate { get; }
    }
}
