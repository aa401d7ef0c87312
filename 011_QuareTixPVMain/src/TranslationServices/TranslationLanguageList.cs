namespace QuareTix.PV.Main.TranslationServices
{
    /// <summary>
    /// The languages of the translations.
    /// </summary>
    public static class TranslationLanguageList
    {
        /// <summary>
        /// A language by its culture; ToString gives the culture name (e.g. de-DE) that
        /// CultureInfo.GetCultureInfo takes.
        /// </summary>
        public sealed class Language
        {
            public static readonly Language de_AT = new Language("de-AT");
            public static readonly Language en_GB = new Language("en-GB");
            public static readonly Language en_US = new Language("en-US");

            private readonly string cultureName;

            private Language(string cultureName)
            {
                this.cultureName = cultureName;
            }

            public override string ToString()
            {
                return cultureName;
            }
        }
    }
}
