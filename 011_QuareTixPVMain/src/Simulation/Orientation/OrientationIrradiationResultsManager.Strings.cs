namespace QuareTix.PV.Main.Simulation.Orientation
{
    /// <summary>
    /// Stand-in for the absent string-table piece of this class: the texts are hidden, so in4
    /// returns an opaque placeholder made from the number (no text is decoded).
    /// </summary>
    internal partial class OrientationIrradiationResultsManager
    {
        private static string in4(int number)
        {
            return "#" + number;
        }
    }
}
