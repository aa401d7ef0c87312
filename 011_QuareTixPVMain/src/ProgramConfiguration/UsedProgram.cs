namespace QuareTix.PV.Main.ProgramConfiguration
{
    /// <summary>
    /// Program ids (<see cref="ProgramInfo.ProgrammId"/>) of the regional editions that the load tests
    /// (007) set before templates are generated. No id is known here, so each is its own name.
    /// </summary>
    public static class UsedProgram
    {
        public const string programm_deutschland = "programm_deutschland";
        public const string programm_deutschland_ökostrom = "programm_deutschland_ökostrom";
        public const string programm_deutschland_arabische_halbinsel = "programm_deutschland_arabische_halbinsel";
        public const string programm_deutschland_moskau = "programm_deutschland_moskau";
        public const string programm_deutschland_indien = "programm_deutschland_indien";
    }
}
