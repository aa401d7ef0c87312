/*
 * Checks an inverter's data model against its own limits and writes each violation into a
 * dictionary supplied by the caller, which maps a field key to a formatted message. CheckModules
 * runs the voltage, power and efficiency checks in that order, and adds the tracker check only
 * when the model has more than one MPP entry. All checks read the model stored at construction and
 * write into the same dictionary. Most checks skip a field, or stop, when its key is already
 * present, so an earlier message for a field wins over a later one. Messages are filled from
 * resource templates, with captions and units looked up in the model's field descriptions.
 */
using QuareTix.Common;
using QuareTix.PV.Calculation.Properties;
using QuareTix.PV.Contracts;
using System;
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.PV.Calculation
{
    /// <summary>
    /// Der Wechselrichter wird auf Konsistenz mit dem Netzanschlusspunkt geprüft.
    /// </summary>
    public class PVInvGridConnVerification
    {
        /// <summary>
        /// Überprüfungsmodell des Netzanschlusspunktes.
        /// </summary>
        private PvInvGridConnVerificationModel verificationModel;

        /// <summary>
        /// Initialisiert ein Objekt der Klasse <see cref="PVInvGridConnVerification"/>.
        /// </summary>
        /// <param name="verficationModel">Überprüfungsmodell des Netzanschlusspunktes.</param>
        public PVInvGridConnVerification(PvInvGridConnVerificationModel verficationModel)
        {
            // Every check reads this model and none of them writes to it.
            this.verificationModel = verficationModel;
        }

        /// <summary>
        /// Erproben der Wirkungsgradanforderungen bezogen auf den<see cref="PvInvGridConnVerificationModel"/> .
        /// </summary>
        /// <param name="Errorlist">Liste mit Validierungsinformationsobjekten.</param>
        public void CheckEfficiency(ref Dictionary<string, string> Errorlist)
        {
            // With fewer than six efficiency points nothing is computed and no entry is added.
            if (this.verificationModel.EfficiencyPointsVerification.Count < 6)
            {

            }
            else
            {
                List<VerificationEfficiencyPoint> effiencyList = this.verificationModel.EfficiencyPointsVerification;
                // The sort builds a new array, leaving the model's list order unchanged. Each of
                // the six weights below then applies to a fixed position by ascending EtaX, and
                // any points after the sixth are ignored.
                VerificationEfficiencyPoint[] orderEfficiency = effiencyList.OrderBy(a => a.EtaX).ToArray();

                // The weights add up to 1.0, so equal EtaY values give that same value back: six
                // points at 0.95 yield 0.95.
                double value = 0.03 * orderEfficiency[0].EtaY + 0.06 * orderEfficiency[1].EtaY + 0.13 * orderEfficiency[2].EtaY + 0.1 * orderEfficiency[3].EtaY + 0.48 * orderEfficiency[4].EtaY + 0.2 * orderEfficiency[5].EtaY;

                // The weighted result must lie in (0.5, 1], so EtaY is treated as a fraction.
                // Points given as percentages, such as 95, give 95, which fails the upper bound.
                if (value <= 0.5 || value > 1)
                {
                    // The result is shown as a percentage with one decimal: 0.42 becomes 42.0, and
                    // 95 becomes 9500.0.
                    string message = string.Format(Resource.RS_UeberprufenEuro, string.Format("{0:0.0}", (value * 100)));
                    Errorlist.Add("EfficiencyEuro", message);
                }
            }
        }

        /// <summary>
        /// Überprüft die verwendete Leistung auf dem Modell.
        /// DC-Leistung oder AC-Leistung über den Maximalwert hinausgeht.
        /// </summary>
        /// <param name="Errorlist">Liste mit Validierungsinformationsobjekten.</param>
        public void CheckLeistung(ref Dictionary<string, string> Errorlist)
        {
            string message;
            string id = "";
            // Four comparisons run in order: DC rating against its maximum, AC rating against its
            // maximum, AC rating against DC rating, then AC maximum against DC maximum.
            if (this.verificationModel.DC_PowerRating > this.verificationModel.MaxDC_Power)
            {
                string zw = Errorstrings.UeberprufenMax;
                // Each template gets six arguments: caption, value and unit of the checked field,
                // then caption, value and unit of the limit. Values print with at most three
                // decimals, so 5.25 stays 5.25 and 4.0 prints as 4.
                message = string.Format(zw, this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.DC_PowerRating)), string.Format("{0:0.###}", this.verificationModel.DC_PowerRating), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.DC_PowerRating))
                                                                , this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxDC_Power)), string.Format("{0:0.###}", this.verificationModel.MaxDC_Power), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxDC_Power)));
                id = AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.DC_PowerRating);
                // An entry already stored under this field key ends the whole method, so the
                // remaining comparisons are not run.
                if (Errorlist.ContainsKey(id))
                {
                    return;
                }
                Errorlist.Add(id, message);
            }
            if (this.verificationModel.AC_PowerRating > this.verificationModel.MaxAC_Power)
            {
                string zw = Resource.RS_UeberprufenMax;
                message = string.Format(zw, this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.AC_PowerRating)), string.Format("{0:0.###}", this.verificationModel.AC_PowerRating), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.AC_PowerRating))
                                                                , this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxAC_Power)), string.Format("{0:0.###}", this.verificationModel.MaxAC_Power), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxAC_Power)));
                id = AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.AC_PowerRating);
                if (Errorlist.ContainsKey(id))
                {
                    return;
                }
                Errorlist.Add(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.AC_PowerRating), message);
            }

            // A rating can fail both this and the previous check. With AC rating 12, AC maximum 10
            // and DC rating 11, the previous check stores the message and this one finds the key
            // and adds nothing. Unlike the other branches it does not return, so the last
            // comparison still runs.
            if (this.verificationModel.AC_PowerRating > this.verificationModel.DC_PowerRating)
            {
                string zw = Resource.RS_UeberprufenMax;
                message = string.Format(zw, this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.AC_PowerRating)), string.Format("{0:0.###}", this.verificationModel.AC_PowerRating), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.AC_PowerRating))
                                                                , this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.DC_PowerRating)), string.Format("{0:0.###}", this.verificationModel.DC_PowerRating), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.DC_PowerRating)));
                id = AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.AC_PowerRating);
                if (!Errorlist.ContainsKey(id))
                {
                    Errorlist.Add(id, message);
                }
            }

            // Compares the two maxima with each other, independent of the ratings checked above.
            if (this.verificationModel.MaxAC_Power > this.verificationModel.MaxDC_Power)
            {
                string zw = Errorstrings.UeberprufenMax;
                message = string.Format(zw, this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxAC_Power)), string.Format("{0:0.###}", this.verificationModel.MaxAC_Power), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxAC_Power))
                                                                , this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxDC_Power)), string.Format("{0:0.###}", this.verificationModel.MaxDC_Power), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxDC_Power)));
                id = AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxAC_Power);
                if (Errorlist.ContainsKey(id))
                {
                    return;
                }
                Errorlist.Add(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxAC_Power), message);
            }
        }

        /// <param name="Errorlist">Liste mit Validierungsinformationsobjekten.</param>
        /// <param name="correctDS">Information, ob Spannung in den Überprüfungsmodellen korrigiert werden sollen.</param>
        public void CheckModules(Dictionary<string, string> Errorlist, bool correctDS)
        {
            // The checks run in sequence on the same dictionary, each adding only its own entries
            // to it.
            this.CheckSpannung(ref Errorlist);
            this.CheckLeistung(ref Errorlist);
            this.CheckEfficiency(ref Errorlist);

            // CheckMultistring runs only when there are at least two MPP entries.
            if (this.verificationModel.MppList.Count > 1)
            {
                this.CheckMultistring(ref Errorlist);
            }
        }

        /// <param name="Errorlist">Liste mit Validierungsinformationsobjekten.</param>
        public void CheckMultistring(ref Dictionary<string, string> Errorlist)
        {
            string message;
            string id = "";
            // Trackers are visited in list order. The first one over a limit produces the only
            // entry, under the shared key MPPList, and the method returns.
            foreach (VerificationMPP mpp in this.verificationModel.MppList)
            {
                // The current limit is tested before the power limit, so a tracker that exceeds
                // both is reported for current only.
                if (mpp.MaxCurrentPerMPP_Tracker > this.verificationModel.MaxCurrentDC)
                {
                    string zw = Resource.RS_UeberprufenMax;
                    message = string.Format(zw, this.GetFieldCaption(AlsavexExtensionMethods.FieldName(mpp, x => x.MaxCurrentPerMPP_Tracker)), string.Format("{0:0.###}", mpp.MaxCurrentPerMPP_Tracker), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(mpp, x => x.MaxCurrentPerMPP_Tracker)), this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxCurrentDC)), string.Format("{0:0.###}", this.verificationModel.MaxCurrentDC), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxCurrentDC)));
                    id = "MPPList";
                    if (Errorlist.ContainsKey(id))
                    {
                        return;
                    }
                    Errorlist.Add(id, message);
                    return;
                }
                else if (mpp.MaxPowerPerMPP_Tracker > this.verificationModel.MaxDC_Power)
                {
                    string zw = Resource.RS_UeberprufenMax;
                    message = string.Format(zw, this.GetFieldCaption(AlsavexExtensionMethods.FieldName(mpp, x => x.MaxPowerPerMPP_Tracker)), string.Format("{0:0.###}", mpp.MaxPowerPerMPP_Tracker), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(mpp, x => x.MaxPowerPerMPP_Tracker)), this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxDC_Power)), string.Format("{0:0.###}", this.verificationModel.MaxDC_Power), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxDC_Power)));
                    id = "MPPList";
                    if (Errorlist.ContainsKey(id))
                    {
                        return;
                    }
                    Errorlist.Add(id, message);
                    return;
                }
            }
        }

        /// <param name="errorlist">Liste mit Validierungsinformationsobjekten.</param>
        public void CheckSpannung(ref Dictionary<string, string> errorlist)
        {
            string message;
            string id = "";
            // Checked once for the whole model, before and independent of any tracker.
            if (this.verificationModel.NominalVoltageDC > this.verificationModel.MaxInputVoltageDC)
            {
                string zw = Resource.RS_UeberprufenMax;
                message = string.Format(zw, this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.NominalVoltageDC)), string.Format("{0:0.###}", this.verificationModel.NominalVoltageDC), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.NominalVoltageDC)),
                                                                this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxInputVoltageDC)), string.Format("{0:0.###}", this.verificationModel.MaxInputVoltageDC), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxInputVoltageDC)));
                errorlist.Add(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.NominalVoltageDC), message);
            }
            foreach (VerificationMPP mpp in this.verificationModel.MppList)
            {
                // The nominal voltage is compared with each tracker's window only when the
                // trackers differ. With a single tracker, or several that compare equal,
                // AreAllMppEqual returns true and both comparisons are skipped.
                if (!this.AreAllMppEqual())
                {
                    // An upper-bound failure adds a message only if the key is free, and the loop
                    // continues with the remaining checks.
                    if (this.verificationModel.NominalVoltageDC > mpp.U_MPP_Max)
                    {
                        string zw = Resource.RS_UeberprufenMax;
                        message = string.Format(zw, this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.NominalVoltageDC)), string.Format("{0:0.###}", this.verificationModel.NominalVoltageDC), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.NominalVoltageDC)),
                                                                        this.GetFieldCaption(AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Max)), string.Format("{0:0.###}", mpp.U_MPP_Max), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Max)));
                        id = AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.NominalVoltageDC);
                        if (!errorlist.ContainsKey(id))
                        {
                            errorlist.Add(id, message);
                        }
                    }
                   
                    // The lower bound is 80 percent of the tracker's minimum. With U_MPP_Min 200
                    // the bound is 160, so a nominal 150 is reported; the limit arguments read as
                    // the caption followed by " * 0.8 = (" and then "160)".
                    if (this.verificationModel.NominalVoltageDC < (mpp.U_MPP_Min * 0.8))
                    {
                        string zw = Errorstrings.UeberprufenMin;
                        message = string.Format(zw, this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.NominalVoltageDC)), string.Format("{0:0.###}", this.verificationModel.NominalVoltageDC), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.NominalVoltageDC)),
                                                                        this.GetFieldCaption(AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Min)) + " * 0.8 = (", string.Format("{0:0.###})", (mpp.U_MPP_Min * 0.8)), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Max)));
                        id = AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.NominalVoltageDC);                       
                        // Failing here ends the method whether or not the entry was added, so
                        // later trackers are not examined.
                        if (errorlist.ContainsKey(id))
                        {
                            return;
                        }
                        errorlist.Add(id, message);
                        return;
                    }
                }
 
                // This check and the next run for every tracker, whether or not the trackers are
                // equal. The first failure of either ends the method.
                if (mpp.U_MPP_Min > mpp.U_MPP_Max)
                {
                    string zw = Errorstrings.UeberprufenMax;
                    message = string.Format(zw, this.GetFieldCaption(AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Min)), string.Format("{0:0.###}", mpp.U_MPP_Min), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Min)),
                                                    this.GetFieldCaption(AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Max)), string.Format("{0:0.###}", mpp.U_MPP_Max), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Max)));
                    id = AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Max);
                    if (errorlist.ContainsKey(id))
                    {
                        return;
                    }
                    errorlist.Add(id, message);
                    return;
                }

                // A tracker whose upper MPP voltage exceeds the inverter's maximum DC input is
                // reported, and the method stops there.
                if (mpp.U_MPP_Max > this.verificationModel.MaxInputVoltageDC)
                {
                    string zw = Errorstrings.UeberprufenMax;
                    message = string.Format(zw, this.GetFieldCaption(AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Max)), string.Format("{0:0.###}", mpp.U_MPP_Max), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Max)),
                                                                this.GetFieldCaption(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxInputVoltageDC)), string.Format("{0:0.###}", this.verificationModel.MaxInputVoltageDC), this.GetFieldUnit(AlsavexExtensionMethods.FieldName(this.verificationModel, x => x.MaxInputVoltageDC)));
                    id = AlsavexExtensionMethods.FieldName(mpp, x => x.U_MPP_Max);
                    if (errorlist.ContainsKey(id))
                    {
                        return;
                    }
                    errorlist.Add("MaxInputVoltageDC", message);
                    return;
                }
            }
        }

        private string GetFieldCaption(string fieldName)
        {
            // Takes the first description whose FieldName matches exactly, using case-sensitive
            // string equality. A missing description yields an empty caption, so the message still
            // formats.
            FieldDescription fieldDescription = this.verificationModel.FieldDescriptions.Where(fn => fn.FieldName.Equals(fieldName)).FirstOrDefault<FieldDescription>();
            if (fieldDescription != null)
            {
                return fieldDescription.FieldCaption;
            }
            return string.Empty;
        }

        private string GetFieldUnit(string fieldName)
        {
            // Same lookup as GetFieldCaption but returns the unit, so a field without a
            // description gets an empty unit.
            FieldDescription fieldDescription = this.verificationModel.FieldDescriptions.Where(fn => fn.FieldName.Equals(fieldName)).FirstOrDefault<FieldDescription>();
            if (fieldDescription != null)
            {
                return fieldDescription.Unit;
            }
            return string.Empty;
        }

        private bool AreAllMppEqual()
        {
            // An empty list counts as not all equal and returns false.
            VerificationMPP firstMpp = this.verificationModel.MppList.FirstOrDefault<VerificationMPP>();
            if (firstMpp == null)
            {
                return false;
            }
            // Counts the entries equal to the first according to VerificationMPP.Equals. The
            // result is true only when that count matches the list size, so a list of one always
            // gives true.
            return this.verificationModel.MppList.FindAll((VerificationMPP m) => m.Equals(firstMpp)).Count == this.verificationModel.MppList.Count;
        }
    }
}
