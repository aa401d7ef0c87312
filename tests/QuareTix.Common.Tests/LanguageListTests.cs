/*
 * Builds a LanguageList from a fixed feature set and a stub settings object. It then checks that
 * the list offers only the enabled languages and applies the stored tag to the thread's UI culture
 * when constructed. SetLanguage must both write the tag back into the settings and switch the
 * culture.
 */
using System.Globalization;
using System.Linq;
using System.Threading;
using Xunit;

namespace QuareTix.Common.Tests
{
    public class LanguageListTests
    {
        /// <summary>
        /// Enables exactly German, English and Polish.
        /// </summary>
        private class Features : ILanguage
        {
            public bool HasGermanLanguage => true;
            public bool HasEnglishLanguage => true;
            public bool HasFrenchLanguage => false;
            public bool HasSpanishLanguage => false;
            public bool HasItalianLanguage => false;
            public bool HasPolishLanguage => true;
        }

        private class Ini : IIniLanguage
        {
            public string LanguageTag { get; set; }
        }

        [Fact]
        public void KeptLanguageAppliesAndAChoiceIsKept()
        {
            // Both construction and SetLanguage change the thread's UI culture, so it is saved
            // here and restored in finally.
            CultureInfo before = Thread.CurrentThread.CurrentUICulture;
            try
            {
                var ini = new Ini { LanguageTag = "de" };
                var list = new LanguageList(new Features(), ini);

                // Only the languages flagged true appear, in this order.
                Assert.Equal(new[] { "de", "en", "pl" }, list.VisibleLanguageList.Select(l => l.LanguageTag));
                Assert.Equal("de", list.ChosenLanguage);
                Assert.Equal("de", Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName);

                list.SetLanguage("en");

                Assert.Equal("en", ini.LanguageTag);
                Assert.Equal("en", list.ChosenLanguage);
                Assert.Equal("en", Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName);
            }
            finally
            {
                Thread.CurrentThread.CurrentUICulture = before;
            }
        }
    }
}
