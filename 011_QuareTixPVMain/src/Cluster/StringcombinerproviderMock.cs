namespace QuareTix.PV.Main.Cluster
{
    /// <summary>
    /// Controller handed to the cluster configuration steps: the battery inverter configuration
    /// controller of the project (it sizes inverter and battery combinations from the current
    /// consumption and AC grid).
    /// </summary>
    internal class StringcombinerproviderMock : BatteryInvConfigurationController
    {
    }
}
