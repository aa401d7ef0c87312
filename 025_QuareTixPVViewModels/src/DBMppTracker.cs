/*
 * Plain data for one MPP tracker: its current and power limits and the voltage window from
 * U_MPP_Min to U_MPP_Max.
 */
using System;

namespace QuareTix.PV.ViewModels
{
    public class DBMppTracker : ObservableObject
    {
        public Guid ID { get; set; }
        public Double MaxCurrentPerMPP_Tracker { get; set; }
        public Double MaxPowerPerMPP_Tracker { get; set; }
        public Double U_MPP_Min { get; set; }
        public Double U_MPP_Max { get; set; }
        public Int32 Postion { get; set; }
    }
}
