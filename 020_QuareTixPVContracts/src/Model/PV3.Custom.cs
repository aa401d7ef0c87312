using System;
using QuareTix.Common;

namespace QuareTix.PV.Contracts.Model
{
    public partial class InvMPP
    {
        public override bool Equals(object obj)
        {
            if (obj == null)
                return false;

            // Only InvMPP or a subclass can match. Any other type, even one with the same fields,
            // is unequal.
            var invMPP = obj as InvMPP;
            if (invMPP == null)
                return false;

            // Compares only the two voltage bounds, the tracker current and the tracker power,
            // each rounded to two decimals, so 600.004 and 600.0 count as equal. ID, Postion and
            // the related grid connection are ignored, so two trackers with different keys can be
            // equal. Reading .Value throws InvalidOperationException when any of these four is
            // null on either side. GetHashCode is not overridden to match, so equal instances may
            // hash apart in dictionaries and sets.
            return U_MPP_Min.Value.Round(2).Equals(invMPP.U_MPP_Min.Value.Round(2)) &&
                U_MPP_Max.Value.Round(2).Equals(invMPP.U_MPP_Max.Value.Round(2)) &&
                MaxCurrentPerMPP_Tracker.Value.Round(2).Equals(invMPP.MaxCurrentPerMPP_Tracker.Value.Round(2)) &&
                MaxPowerPerMPP_Tracker.Value.Round(2).Equals(invMPP.MaxPowerPerMPP_Tracker.Value.Round(2));
        }
    }
}
