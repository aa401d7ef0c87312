using System.Collections.Generic;

namespace QuareTix.PV.Calculation
{
  public class PvInvGridConnVerificationModel
  {
    /// <summary>
    /// Carries an inverter's AC and DC ratings and limits, together with lists of MPP entries,
    /// efficiency points and field descriptions used for verification. The constructor creates all
    /// three lists empty, so callers can add to them without first checking for null.
    /// </summary>
    public double AC_PowerRating { get; set; }

    public double DC_PowerRating { get; set; }

    public List<VerificationEfficiencyPoint> EfficiencyPointsVerification { get; set; }

    public List<FieldDescription> FieldDescriptions { get; set; }

    public double MaxAC_Power { get; set; }

    public double MaxCurrentDC { get; set; }

    public double MaxDC_Power { get; set; }

    public double MaxInputVoltageDC { get; set; }

    public double MaxSpannung_DC { get; set; }

    public List<VerificationMPP> MppList { get; set; }

    public double NominalVoltageDC { get; set; }

    public PvInvGridConnVerificationModel()
    {
      this.MppList = new List<VerificationMPP>();
      this.EfficiencyPointsVerification = new List<VerificationEfficiencyPoint>();
      this.FieldDescriptions = new List<FieldDescription>();
    }
  }
}
