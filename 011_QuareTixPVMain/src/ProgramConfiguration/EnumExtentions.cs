/*
 * Maps each RegionalTemplate to a localized title, a localized hint text and a numeric
 * unbalanced-load default. LocalizedHint builds its text from the other two methods. It starts
 * with a heading naming the country title. It then adds a line filled with that template's
 * unbalanced-load value, or, for USA, a line filled with a fixed 600. Templates without a case in
 * a switch fall back to the general resource strings and to 4.6.
 */
using System;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.ProgramConfiguration
{
    /// <summary>
    /// Diese Methoden ersetzen die ToString() Methoden der RegionalTemplate-Enums
    /// </summary>
    public static class EnumExtentions
    {
        /// <summary>
        /// Any template without a case gets the general hint unchanged. Example: GBR gives the
        /// RS_RegionalHintFor heading filled with the UK title, two line breaks, then
        /// RS_VorgabeSchieflast filled with 3.68.
        /// </summary>
        public static string LocalizedHint(this RegionalTemplate template)
        {
            string standard = Resources.RS_RegionalHintGeneral;
            // Built for every template, including those for which the default branch discards it.
            string country = String.Format(Resources.RS_RegionalHintFor, template.LocalizedTitel()) + "\n\n";
            switch (template)
            {
                case RegionalTemplate.DEU:
                    standard = country + String.Format(Resources.RS_VorgabeSchieflast, template.UnbalancedLoad());
                    break;
                // USA alone gets RS_VorgabeSystemspannung filled with 600 instead of the
                // unbalanced-load line.
                case RegionalTemplate.USA:
                    standard = country + String.Format(Resources.RS_VorgabeSystemspannung, 600);
                    break;
                case RegionalTemplate.GBR:
                    standard = country + String.Format(Resources.RS_VorgabeSchieflast, template.UnbalancedLoad());
                    break;
                case RegionalTemplate.ITA:
                    standard = country + String.Format(Resources.RS_VorgabeSchieflast, template.UnbalancedLoad());
                    break;
                case RegionalTemplate.AUT:
                    standard = country + String.Format(Resources.RS_VorgabeSchieflast, template.UnbalancedLoad());
                    break;
                case RegionalTemplate.CHE:
                    standard = country + String.Format(Resources.RS_VorgabeSchieflast, template.UnbalancedLoad());
                    break;
                case RegionalTemplate.POL:
                    standard = country + String.Format(Resources.RS_VorgabeSchieflast, template.UnbalancedLoad());
                    break;
            }
            return standard;
        }

        /// <summary>
        /// Templates without a case get RS_RegionalTextGeneral. The returned title also fills the
        /// heading in LocalizedHint, so a change here changes both texts.
        /// </summary>
        public static string LocalizedTitel(this RegionalTemplate template)
        {
            string standard = Resources.RS_RegionalTextGeneral;
            switch (template)
            {
                case RegionalTemplate.DEU:
                    standard = Resources.RS_RegionalTextDeutschland;
                    break;
                case RegionalTemplate.USA:
                    standard = Resources.RS_RegionalTextUSA;
                    break;
                case RegionalTemplate.GBR:
                    standard = Resources.RS_RegionalTextUK;
                    break;
                case RegionalTemplate.ITA:
                    standard = Resources.RS_RegionalTextItaly;
                    break;
                case RegionalTemplate.AUT:
                    standard = Resources.RS_RegionalTextÖsterreich;
                    break;
                case RegionalTemplate.CHE:
                    standard = Resources.RS_RegionalTextSchweiz;
                    break;
                case RegionalTemplate.POL:
                    standard = Resources.RS_RegionalText_Polen;
                    break;
            }
            return standard;
        }

        /// <summary>
        /// Templates without a case, USA among them, get 4.6, the same as DEU and AUT.
        /// LocalizedHint passes this value into RS_VorgabeSchieflast, so changing a number here
        /// changes the hint shown for that template.
        /// </summary>
        public static double UnbalancedLoad(this RegionalTemplate template)
        {
            double standard = 4.6;
            switch (template)
            {
                case RegionalTemplate.DEU:
                    standard = 4.6;
                    break;
                case RegionalTemplate.GBR:
                    standard = 3.68;
                    break;
                case RegionalTemplate.ITA:
                    standard = 6;
                    break;
                case RegionalTemplate.AUT:
                    standard = 4.6;
                    break;
                case RegionalTemplate.CHE:
                    standard = 3.6;
                    break;
                case RegionalTemplate.POL:
                    standard = 1.8;
                    break;
            }
            return standard;
        }
    }
}
