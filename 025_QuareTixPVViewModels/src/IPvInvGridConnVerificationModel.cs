/*
 * Declares the settable rating, efficiency, wiring, protection and identity data used to verify a
 * grid-connected inverter. Nothing here enforces ranges or min-below-max pairs, so any such check
 * falls to implementers or callers. Limits for each tracker sit in the list at the end, with one
 * IMppTrackerVerificationModel per entry.
 */
using System;
using System.Collections.Generic;
namespace QuareTix.PV.ViewModels
{
    public interface IPvInvGridConnVerificationModel
    {
        double DC_PowerRating { get; set; }
        double MaxDC_Power { get; set; }
        double AC_PowerRating { get; set; }
        double MaxAC_Power { get; set; }
        double FeedInFrom { get; set; }
        double StandbyConsumption { get; set; }
        double NightConsumption { get; set; }
        double MatchingEtaMPP20 { get; set; }
        double MatchingEtaMPP100 { get; set; }
        double MaxInputVoltageDC { get; set; }
        double MaxCurrentDC { get; set; }
        double NominalVoltageDC { get; set; }
        double EtaEU { get; set; }
        double EtaCEC { get; set; }
        int NumberOfPhases { get; set; }
        bool WithTransformer { get; set; }
        double ChangeOfEtaDependentOnVoltage { get; set; }
        /// <summary>
        /// This count is declared as a double, unlike the int phase count and ParalellOperating.
        /// </summary>
        double DC_InputCount { get; set; }
        double MinWireCrossSectionDC { get; set; }
        double MaxWireCrossSectionDC { get; set; }
        bool DC_IsolationSwitch { get; set; }
        /// <summary>
        /// The protection class is free text rather than a number.
        /// </summary>
        string IP_ProtectionClass { get; set; }
        double MinWireCrossSectionAC { get; set; }
        double MaxWireCrossSectionAC { get; set; }
        int ParalellOperating { get; set; }
        Guid ID { get; set; }
        string Name { get; set; }
        string CompanyName { get; set; }
        /// <summary>
        /// The setter replaces the whole list, and whether null is allowed is left to implementers.
        /// </summary>
        List<IMppTrackerVerificationModel> MppTrackerVerificationModels { get; set; }
    }
}
