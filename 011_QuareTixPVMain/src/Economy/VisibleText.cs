/*
 * Pairs a display value with its unit and a visibility flag that is derived from the value.
 */
namespace QuareTix.PV.Main.Economy
{
    using QuareTix.Common;

    public class VisibleText
    {
        public bool Visible { get; set; }
        public VisibleText()
        {
            Wert = string.Empty;
            Unit = string.Empty;
            Visible = false;
        }

        public VisibleText(string val)
        {
            Wert = val;
            Visible = true;
        }

        private string myWert;
        public string Wert
        {
            get
            {
                return this.myWert;
            }

            set
            {
                this.myWert = value;
                // Visible is recomputed on every Wert assignment, so the constructors set Visible
                // after Wert. This means the string constructor shows even an empty value.
                Visible = !myWert.IsEmpty();
            }
        }

        public string Unit { get; set; }
    }
}
