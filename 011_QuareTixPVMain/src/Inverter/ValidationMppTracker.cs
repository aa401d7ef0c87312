using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Class to validate one mpp in multiple ways.
    /// </summary>
    public class ValidationMppTracker
    {
        public readonly MppGrenzen grenzen;
        private readonly VsViewController viewController;

        /// <summary>
        /// Initializes a new instance of the <see cref="ValidationMppTracker"/> class.
        /// </summary>
        /// <param name="wr">The wr.</param>
        /// <param name="anMpp">An MPP.</param>
        /// <param name="area">The module area.</param>
        public ValidationMppTracker(WrObj wr, MPPTracker anMpp, ModuleArea area)
        {
            Mpp = anMpp;
            viewController = new VsViewController(Mpp, wr, area);
            grenzen = viewController.Grenzen;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ValidationMppTracker"/> class.
        /// </summary>
        /// <param name="mpp">MPP.</param>
        /// <param name="viewController">ViewController.</param>
        /// <param name="grenzen">The grenzen.</param>
        public ValidationMppTracker(MPPTracker mpp, VsViewController viewController, MppGrenzen grenzen)
        {
            Mpp = mpp;
            this.viewController = viewController;
            this.grenzen = grenzen;
        }

        /// <summary>
        /// Gets or sets the MPP.
        /// </summary>
        /// <value>
        /// The MPP.
        /// </value>
        public MPPTracker Mpp { get; set; }

        /// <summary>
        /// Calculates the valid combinations.
        /// </summary>
        /// <param name="freeMPPpossible">if set to <c>true</c> [free MP ppossible].</param>
        /// <returns>The list entries of the valid combinations.</returns>
        public List<string> ValidCombinations(bool freeMPPpossible)
        {
            List<string> retList = new List<string>();
            var orangeConfigurations = new List<string>();
            // Outer loop runs over the tolerance string counts, inner loop over the absolute
            // series range, so every listed entry has a string count from that list and a series
            // count within the absolute limits.
            foreach (var numberInString in grenzen.StrangListe(true))
            {
                for (int numberOfSeries = grenzen.AbsMinInReihe; numberOfSeries <= grenzen.AbsMaxInReihe; numberOfSeries++)
                {
                    // Green is tested before orange, so a combination that meets both lands only
                    // in the design group and never appears twice.
                    if (IsGreen(numberOfSeries, numberInString))
                    {
                        retList.Add(BuildListEntry(numberInString, numberOfSeries));
                    }
                    else if (IsOrange(numberOfSeries, numberInString))
                    {
                        orangeConfigurations.Add(BuildListEntry(numberInString, numberOfSeries));
                    }
                }
            }
            // Headers are inserted only when their group has entries, so an empty group shows no
            // bare heading.
            if (orangeConfigurations.Count > 0)
            {
                orangeConfigurations.Insert(0, "<b>" + Properties.Resources.RS_Toleranzbereich + "</b>");
            }
            if (retList.Count > 0)
            {
                retList.Insert(0, "<b>" + Properties.Resources.RS_Auslegungsbereich + "</b>");
            }
            // Design entries come first, then tolerance entries; the current configuration can
            // only match an entry if it uses the same text built by BuildListEntry.
            retList.AddRange(orangeConfigurations);
            // If the current configuration is not among the listed combinations and the MPP is not
            // free, it is appended under its own heading so the current choice still shows in the
            // list.
            if (!retList.Contains(Mpp.WriteMPPs()) && !Mpp.IsFree)
            {
                retList.Add("<b>" + Properties.Resources.RS_Sperrbereich + "</b>");
                retList.Add(Mpp.WriteMPPs());
            }
            if (freeMPPpossible)
            {
                retList.Add(Properties.Resources.RS_NichtBelegt);
            }
            // The closing entries are only added while the current configuration is inside the
            // view range; otherwise they are left out.
            if (!BeyondDefaultRange())
            {
                retList.Add("<b>");
                retList.Add(Properties.Resources.RS_Weitere_Verschaltungen);
            }
            return retList;
        }

        /// <summary>
        /// Checks if numberInSeries in MPP is smaller than absMax
        /// </summary>
        /// <param name="anzahl">The anzahl.</param>
        /// <returns>true if smaller</returns>
        public bool AbsMaxReiheValid(int anzahl)
        {
            return (anzahl <= grenzen.AbsMaxInReihe);
        }

        /// <summary>
        /// Checks if numberInSeries in MPP is smaller than absMax
        /// </summary>
        /// <returns>true if smaller</returns>
        public bool AbsMaxReiheValid()
        {
            return (Mpp.NumberInSeries <= grenzen.AbsMaxInReihe);
        }

        /// <summary>
        /// Checks is anzahl km specified is part of the allowed list of km.
        /// </summary>
        /// <param name="a">The anzahl.</param>
        /// <returns>true if so, else false</returns>
        private bool AbsMaxStringsInList(int a)
        {
            return grenzen.StrangListe(true).Contains(a);
        }

        /// <summary>
        /// Calculates if strings to calc. is smaller than abs. allowed strings.
        /// </summary>
        /// <param name="strings">Strings to be checked</param>
        /// <returns>true if smaller, else false</returns>
        public bool AbsMaxStringsValid(int strings)
        {
            return (strings <= grenzen.CalculateMaxStrings(true));
        }

        /// <summary>
        /// Calculates if strings in actual mpp is smaller than abs. allowed strings.
        /// </summary>
        /// <returns>true if smaller, else false</returns>
        public bool AbsMaxStringsValid()
        {
            return (Mpp.Strings <= grenzen.CalculateMaxStrings(true));
        }

        /// <summary>
        /// Determines whether the special design rule applies to the strings of the MPP.
        /// </summary>
        /// <returns>true if the strings are allowed but not part of the allowed list</returns>
        public bool AuslegungsregelAktiv()
        {
            // Zero strings means an unused MPP, so the rule never applies to it.
            if (Mpp.Strings == 0)
            {
                return false;
            }
            return AbsMaxStringsValid(Mpp.Strings) && !AbsMaxStringsInList(Mpp.Strings);
        }

        /// <summary>
        /// Determines whether the special design rule applies to the given strings.
        /// </summary>
        public bool AuslegungsregelAktiv(int strings)
        {
            if (strings == 0)
            {
                return false;
            }
            // True when the count stays within the maximum but is not one of the listed counts, so
            // it is allowed only as a special case.
            return AbsMaxStringsValid(strings) && !AbsMaxStringsInList(strings);
        }

        /// <summary>
        /// Checks if numberInSeries in MPP is bigger than absMin
        /// </summary>
        /// <param name="anzahl">The number of modules</param>
        /// <returns>true if bigger</returns>
        public bool AbsMinReiheValid(int anzahl)
        {
            return (anzahl >= grenzen.AbsMinInReihe);
        }

        /// <summary>
        /// Checks if numberInSeries in actual mpp is bigger than absMin
        /// </summary>
        /// <returns>true if bigger, else false</returns>
        public bool AbsMinReiheValid()
        {
            return (Mpp.NumberInSeries >= grenzen.AbsMinInReihe);
        }

        /// <summary>
        /// Determines whether [is green] [the specified anzahl].
        /// </summary>
        /// <param name="anzahl">Number of modules in series.</param>
        /// <param name="strings">The strings (parallel combinations)</param>
        /// <returns>
        ///   <c>true</c> if [is green] [the specified anzahl]; otherwise, <c>false</c>.
        /// </returns>
        public bool IsGreen(int anzahl, int strings)
        {
            // The total module count (strings times modules in series) is checked against the
            // design range, so 2 strings of 10 are tested as 20 modules.
            bool isRelMpp = grenzen.IsToleranceAreaRelMpp(strings * anzahl);
            return (isRelMpp
                && RelMaxReiheValid(anzahl)
                && RelMinReiheValid(anzahl)
                && RelMaxStringsValid(strings));
        }

        /// <summary>
        /// Determines whether [is green].
        /// </summary>
        /// <returns>
        ///   <c>true</c> if [is green]; otherwise, <c>false</c>.
        /// </returns>
        public bool IsGreen()
        {
            // A free MPP always counts as green, whatever its series and string values.
            if (Mpp.IsFree)
            {
                return true;
            }
            return IsGreen(Mpp.NumberInSeries, Mpp.Strings);
        }

        /// <summary>
        /// Determines whether [is orange].
        /// </summary>
        /// <returns>
        ///   <c>true</c> if [is orange]; otherwise, <c>false</c>.
        /// </returns>
        public bool IsOrange()
        {
            return IsOrange(Mpp.NumberInSeries, Mpp.Strings);
        }

        /// <summary>
        /// Determines whether [is in tolerance] [the specified anzahl].
        /// </summary>
        /// <param name="anzahl">The anzahl.</param>
        /// <param name="strings">The strings.</param>
        /// <returns>
        /// 0: not inside tolerance
        /// 1: inside tolerance
        /// 2: perfect configuration
        /// </returns>
        public int IsInTolerance(int anzahl, int strings)
        {
            // Green is checked first because a design combination can also meet the tolerance
            // rules; it must return 2, not 1.
            if (IsGreen(anzahl, strings))
            {
                return 2;
            }

            if (IsOrange(anzahl, strings))
            {
                return 1;
            }
            return 0;
        }

        /// <summary>
        /// Determines whether [is orange] [the specified anzahl].
        /// </summary>
        /// <param name="anzahl">Number of modules in series.</param>
        /// <param name="strings">The strings.</param>
        /// <returns>
        ///   <c>true</c> if [is orange] [the specified anzahl]; otherwise, <c>false</c>.
        /// </returns>
        public bool IsOrange(int anzahl, int strings)
        {
            // Orange uses the absolute series limits and the tolerance string list, where green
            // uses the relative limits and the design list.
            bool isMpp = grenzen.IsToleranceAreaMpp(strings * anzahl);
            return isMpp
                && AbsMaxReiheValid(anzahl)
                && AbsMinReiheValid(anzahl)
                && AbsMaxStringsInList(strings);
        }

        /// <summary>
        /// Determines whether no strings are possible.
        /// </summary>
        /// <returns>
        ///   <c>true</c> if no strings are possible; otherwise, <c>false</c>.
        /// </returns>
        public bool KeineStringsValid()
        {
            return (grenzen.CalculateMaxStrings(true) == 0);
        }

        /// <summary>
        /// Determines wether to many modules where tried in a mpp.
        /// </summary>
        /// <returns>true if to many modules</returns>
        public bool LeistungNotValid()
        {
            return (Mpp.AnzahlModule > grenzen.AbsMaxAnzahlModuleProMpp);
        }

        /// <summary>
        /// Determines whether the MPP configuration lies beyond the default range.
        /// </summary>
        /// <returns>true if beyond the default range</returns>
        private bool BeyondDefaultRange()
        {
            // Zero for series or strings means not set and is never treated as out of range.
            if (Mpp.NumberInSeries != 0)
            {
                if (Mpp.NumberInSeries < viewController.StartX)
                {
                    return true;
                }
            }
            if (Mpp.NumberInSeries != 0)
            {
                if (Mpp.NumberInSeries > viewController.EndX)
                {
                    return true;
                }
            }
            if (Mpp.Strings != 0)
            {
                if (Mpp.Strings > viewController.EndY)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Tries to find a acceptable combination.
        /// </summary>
        /// <returns>true if a combination was found and set</returns>
        public bool OrangeConfiguration()
        {
            // The search order matches ValidCombinations, so the first tolerance entry in that
            // list is the one applied here.
            foreach (var numberInString in grenzen.StrangListe(true))
            {
                for (int numberOfSeries = grenzen.AbsMinInReihe; numberOfSeries <= grenzen.AbsMaxInReihe; numberOfSeries++)
                {
                    if (IsOrange(numberOfSeries, numberInString))
                    {
                        // Both values are written to the MPP only on a match; when false is
                        // returned the MPP is left as it was.
                        Mpp.NumberInSeries = numberOfSeries;
                        Mpp.Strings = numberInString;
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Determines whether passed anzahl is smaller than allowed rel. modules in series.
        /// </summary>
        /// <param name="anzahl">Number of modules in series.</param>
        /// <returns>
        ///   <c>true</c> if given number of modules in series is smaller than allowed rel. modules in series; otherwise, <c>false</c>.
        /// </returns>
        public bool RelMaxReiheValid(int anzahl)
        {
            return (anzahl <= grenzen.RelMaxInReihe);
        }

        /// <summary>
        /// Checks if number of strings is valid.
        /// </summary>
        /// <param name="strings">The number of strings.</param>
        /// <returns>true if the number of strings is part of the allowed list</returns>
        public bool RelMaxStringsValid(int strings)
        {
            return grenzen.StrangListe(false).Contains(strings);
        }

        /// <summary>
        /// Determines whether passed anzahl is bigger than allowed rel. modules in series.
        /// </summary>
        /// <param name="anzahl">Number of modules in series.</param>
        /// <returns>
        ///   <c>true</c> if given number of modules in series is bigger than allowed rel. modules in series; otherwise, <c>false</c>.
        /// </returns>
        public bool RelMinReiheValid(int anzahl)
        {
            return (anzahl >= grenzen.RelMinInReihe);
        }

        /// <summary>
        /// Address generator for a given mpp configuration.
        /// </summary>
        /// <param name="a">The most left value.</param>
        /// <param name="b">The most right value.</param>
        /// <returns>A new string out of the given parameter.</returns>
        private string BuildListEntry(int a, int b)
        {
            // Singular label only for exactly one string; zero and other counts get the plural.
            var vendor = (a == 1) ? Properties.Resources.RS_String : Properties.Resources.RS_Strings;
            // The text is a string count, then a series count, for example "3 Strings 12 modules
            // in series" for a = 3, b = 12.
            return string.Format("{0} {1} {2} {3}", a, vendor, b, Properties.Resources.RS_ModuleInReihe);
        }
    }
}
