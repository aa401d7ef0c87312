using System.Collections.Generic;
using System.Globalization;
using System.Threading;

namespace QuareTix.Common
{
    /// <summary>Which user-interface languages the licensed feature set offers.</summary>
    public interface ILanguage
    {
        bool HasGermanLanguage { get; }
        bool HasEnglishLanguage { get; }
        bool HasFrenchLanguage { get; }
        bool HasSpanishLanguage { get; }
        bool HasItalianLanguage { get; }
        bool HasPolishLanguage { get; }
    }

    /// <summary>Where the chosen language tag is kept between sessions (the program's ini).</summary>
    public interface IIniLanguage
    {
        string LanguageTag { get; set; }
    }

    /// <summary>One selectable user-interface language.</summary>
    public class Language
    {
        public Language(string languageName, string languageTag)
        {
            LanguageName = languageName;
            LanguageTag = languageTag;
        }

        /// <summary>Name shown to the user, in the language itself.</summary>
        public string LanguageName { get; private set; }

        /// <summary>Culture name, e.g. "de".</summary>
        public string LanguageTag { get; private set; }

        /// <summary>The user-interface language of the current thread.</summary>
        public static Language Instance
        {
            get
            {
                CultureInfo culture = Thread.CurrentThread.CurrentUICulture;
                return new Language(culture.NativeName, culture.TwoLetterISOLanguageName);
            }
        }

        /// <summary>
        /// A text of the program's hidden string table by its number. The table is absent and is
        /// not decoded: the result is an opaque placeholder made from the number.
        /// </summary>
        public string this[int number]
        {
            get { return "#" + number.ToString(CultureInfo.InvariantCulture); }
        }
    }

    /// <summary>
    /// The languages the features allow, and the one chosen. The chosen tag is kept in the ini and
    /// becomes the thread's UI culture, so resources are read in that language.
    /// </summary>
    public class LanguageList
    {
        private readonly IIniLanguage _ini;

        public LanguageList(ILanguage features, IIniLanguage ini)
        {
            _ini = ini;
            VisibleLanguageList = new List<Language>();
            if (features.HasGermanLanguage) VisibleLanguageList.Add(new Language("Deutsch", "de"));
            if (features.HasEnglishLanguage) VisibleLanguageList.Add(new Language("English", "en"));
            if (features.HasFrenchLanguage) VisibleLanguageList.Add(new Language("Français", "fr"));
            if (features.HasSpanishLanguage) VisibleLanguageList.Add(new Language("Español", "es"));
            if (features.HasItalianLanguage) VisibleLanguageList.Add(new Language("Italiano", "it"));
            if (features.HasPolishLanguage) VisibleLanguageList.Add(new Language("Polski", "pl"));

            // A language kept in the ini applies at once; without one the system's language stays.
            if (string.IsNullOrEmpty(ini.LanguageTag))
            {
                ChosenLanguage = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName;
            }
            else
            {
                SetLanguage(ini.LanguageTag);
            }
        }

        public List<Language> VisibleLanguageList { get; private set; }

        /// <summary>Tag of the chosen language.</summary>
        public string ChosenLanguage { get; private set; }

        public void SetLanguage(string languageTag)
        {
            ChosenLanguage = languageTag;
            _ini.LanguageTag = languageTag;
            Thread.CurrentThread.CurrentUICulture = new CultureInfo(languageTag);
        }
    }
}
