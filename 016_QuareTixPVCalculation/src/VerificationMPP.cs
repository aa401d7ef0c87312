/*
 * Holds four MPP tracker limits and gives them value equality at two-decimal precision.
 */
namespace QuareTix.PV.Calculation
{
    using System;

    using QuareTix.Common;

    public class VerificationMPP
    {
        #region MPPX

        public double MaxCurrentPerMPP_Tracker { get; set; }

        public double MaxPowerPerMPP_Tracker { get; set; }

        public double U_MPP_Max { get; set; }

        public double U_MPP_Min { get; set; }

        #endregion

        public override bool Equals(object obj)
        {
            if (obj == null)
            {
                return false;
            }

            var cmp = obj as VerificationMPP;

            // The as-cast gives null for any other type, which makes such objects unequal, and
            // both sides pass through Round(2) before each compare.
            var result = cmp != null && this.U_MPP_Min.Round(2).Equals(cmp.U_MPP_Min.Round(2));
            // The && chain stops at the first property that differs.
            result = result && this.U_MPP_Max.Round(2).Equals(cmp.U_MPP_Max.Round(2));
            result = result && this.MaxCurrentPerMPP_Tracker.Round(2).Equals(cmp.MaxCurrentPerMPP_Tracker.Round(2));
            result = result && this.MaxPowerPerMPP_Tracker.Round(2).Equals(cmp.MaxPowerPerMPP_Tracker.Round(2));

            return result;
        }
    }
}
