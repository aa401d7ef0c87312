/*
 * One bar-chart marker: its distance from the scale start, an IstHochgesetzt flag that defaults to
 * false, and a label joining text and value.
 */
namespace QuareTix.PV.Main.Inverter
{
    public class WertMitLinie
    {
        public WertMitLinie()
        {
            IstHochgesetzt = false;
        }

        public double AbstandAufSkala { get; set; }

        public bool IstHochgesetzt { get; set; }

        public void ConcatTextAndValue(string txt, double val)
        {
            Text = txt + Properties.Resources.RS_SpaceAsString + val;
        }

        public string Text { get; set; }
    }

}
