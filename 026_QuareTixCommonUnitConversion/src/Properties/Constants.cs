namespace QuareTix.Common.Properties
{
    /// <summary>
    /// Code-analysis texts for the SuppressMessage attributes of this assembly.
    /// </summary>
    internal static class Constants
    {
        public const string MicrosoftDesignRules = "Microsoft.Naming";
        public const string IdentifiersShouldMatchPatternsMessage = "CA1704:IdentifiersShouldBeSpelledCorrectly";
    }
}
