namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B0F RID: 2831
    public interface ISimulationController
    {
        // Token: 0x06006F53 RID: 28499
        bool StartSimulation();
    }
}
