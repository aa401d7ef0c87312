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
            // equal. A value unset on one side only makes the trackers unequal; unset on both
            // sides counts as equal. GetHashCode is not overridden to match, so equal instances may
            // hash apart in dictionaries and sets.
            return object.Equals(U_MPP_Min?.Round(2), invMPP.U_MPP_Min?.Round(2)) &&
                object.Equals(U_MPP_Max?.Round(2), invMPP.U_MPP_Max?.Round(2)) &&
                object.Equals(MaxCurrentPerMPP_Tracker?.Round(2), invMPP.MaxCurrentPerMPP_Tracker?.Round(2)) &&
                object.Equals(MaxPowerPerMPP_Tracker?.Round(2), invMPP.MaxPowerPerMPP_Tracker?.Round(2));
        }
    }
}
