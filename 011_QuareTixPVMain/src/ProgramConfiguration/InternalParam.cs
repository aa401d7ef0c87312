namespace QuareTix.PV.Main.ProgramConfiguration
{
    /// <summary>Internal file names of the session's temp folder.</summary>
    public static class InternalParam
    {
        /// <summary>The 2D roof (XML), exchanged with the roof dialog and copied through it.</summary>
        public const string RoofName = "roof2d.xml";
    }
}
