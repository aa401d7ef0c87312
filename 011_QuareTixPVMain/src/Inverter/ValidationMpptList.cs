using System;
using System.Collections.Generic;
using QuareTix.PV.Main.ErrorHandling;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Class to validate a list of mpps.
    /// </summary>
    public class ValidationMPPList : List<ValidationMppTracker>
    {
        /// <summary>
        /// Determines whether [has strings error].
        /// </summary>
        /// <returns>
        ///   <c>true</c> if [has strings error]; otherwise, <c>false</c>.
        /// </returns>
        private bool HasStringsError()
        {
            bool retValue = false;
            foreach (var item in this)
            {
                // Both checks fail at once only when the maximum in series is below the minimum,
                // so no series count can work; an MPP with nothing in series is skipped.
                if (item.AbsMaxReiheValid() == false &&
                    item.AbsMinReiheValid() == false &&
                    item.Mpp.NumberInSeries != 0)
                {
                    retValue = true;
                    break;
                }
            }
            return retValue;
        }

        /// <summary>
        /// Determines whether [has Strings too big error].
        /// </summary>
        /// <returns>
        ///   <c>true</c> if no strings are possible for any mpp; otherwise, <c>false</c>.
        /// </returns>
        private bool HasStringsTooBigError()
        {
            // One MPP with a zero maximum string count is enough to set the flag for the whole
            // list.
            bool retValue = false;
            foreach (var item in this)
            {
                if (item.KeineStringsValid())
                {
                    retValue = true;
                    break;
                }
            }
            return retValue;
        }

        /// <summary>
        /// Errors the strings.
        /// </summary>
        /// <returns>The collected mpp errors.</returns>
        public MppErrors ErrorStrings()
        {
            MppErrors retValue = new MppErrors();
            // Both general flags are set before the loop, because they decide which checks per MPP
            // are skipped.
            retValue.KeineModulanzahlInReiheMoeglich = HasStringsError();
            retValue.KeineStraengeMoeglich = HasStringsTooBigError();
            string mpp;
            int grenze;
            int number;
            string error;
            foreach (var item in this)
            {
                mpp = item.Mpp.MPPBezeichner;
                // Per-MPP series errors are only collected when no general series error exists, so
                // the same fault is not reported on every MPP.
                if (!retValue.KeineModulanzahlInReiheMoeglich)
                {                   
                    number =  item.Mpp.NumberInSeries;
                    error = "";
                    grenze = 0;
                    if (!item.AbsMaxReiheValid())
                    {
                        error = ErrorMessages.ModulanzahlInReiheUeberschritten;
                        grenze = item.grenzen.AbsMaxInReihe;
                    }
                    // This runs after the maximum check, so if both fail the error and its limit
                    // come from the minimum; a series count of zero means unused and is not
                    // reported.
                    if (!item.AbsMinReiheValid() && number != 0)
                    {
                        error = ErrorMessages.ModulanzahlInReiheUnterschritten;
                        grenze = item.grenzen.AbsMinInReihe;
                    }
                    if (error != "")
                    {
                        MppError mppError = new MppError(mpp);
                        // The format gets the limit first and the actual value second, so the
                        // message texts must use them in that order.
                        mppError.Text = String.Format(error, grenze, number);
                        retValue.Add(mppError);
                    }
                }
                // String checks are skipped when any MPP allows no strings at all, because the
                // general flag already covers it.
                if (!retValue.KeineStraengeMoeglich)
                {
                    if (!item.AbsMaxStringsValid())
	                {
                        grenze = item.grenzen.CalculateMaxStrings(true);
		                number = item.Mpp.Strings;
                        MppError mppError = new MppError(mpp);
                        mppError.Text = String.Format(ErrorMessages.StranganzahlUeberschritten, grenze,number);
                        retValue.Add(mppError);
	                }
                    if (item.AuslegungsregelAktiv())
                    {
                        MppError mppError = new MppError(mpp);
                        mppError.Text = Properties.Resources.RS_SpezielleAuslegungsregelWarnung;
                        retValue.Add(mppError);
                    }
                }
                // The per-MPP module limit is always checked, whatever the general flags say.
                if (item.LeistungNotValid())
                {
                    grenze = item.grenzen.AbsMaxAnzahlModuleProMpp;
                    number = item.Mpp.AnzahlModule;
                    MppError mppError = new MppError(mpp);
                    mppError.Text = String.Format(ErrorMessages.ModulanzahlUeberschritten, grenze, number);
                    retValue.Add(mppError);
                }                
            }
            return retValue;
        }
    }

    /// <summary>
    /// Holds mpp errors.
    /// </summary>
    public class MppErrors : List<MppError>
    {
        /// <summary>
        /// Gets or sets the keine modulanzahl in reihe moeglich.
        /// </summary>
        /// <value>
        /// The keine modulanzahl in reihe moeglich.
        /// </value>
        public bool KeineModulanzahlInReiheMoeglich { get; set; }
        /// <summary>
        /// Gets or sets the keine straenge moeglich.
        /// </summary>
        /// <value>
        /// The keine straenge moeglich.
        /// </value>
        public bool KeineStraengeMoeglich { get; set; }
    }

    /// <summary>
    /// Holds one mpp error.
    /// </summary>
    public class MppError
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="MppError"/> class.
        /// </summary>
        /// <param name="bez">The bez.</param>
        public MppError(string bez)
        {
            MppBezeichner = bez;
        }
        /// <summary>
        /// Gets or sets the text.
        /// </summary>
        /// <value>
        /// The text.
        /// </value>
        public string Text { get; set; }
        /// <summary>
        /// Gets or sets the MPP bezeichner.
        /// </summary>
        /// <value>
        /// The MPP bezeichner.
        /// </value>
        public string MppBezeichner { get; set; }
    }
}
