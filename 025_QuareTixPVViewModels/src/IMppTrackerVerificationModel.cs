/*
 * Describes one tracker's verification limits: a maximum current, a maximum power and a voltage
 * window, with a Guid and an integer position.
 */
using System;

namespace QuareTix.PV.ViewModels
{
    public interface IMppTrackerVerificationModel
    {
        Guid ID { get; set; }
        double MaxCurrentPerMPP_Tracker { get; set; }
        double MaxPowerPerMPP_Tracker { get; set; }
        double U_MPP_Max { get; set; }
        double U_MPP_Min { get; set; }
        /// <summary>
        /// The name is spelled Postion here, so implementers must match that spelling exactly.
        /// </summary>
        int Postion { get; set; }
    }
}
