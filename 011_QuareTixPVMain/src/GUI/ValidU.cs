/*
 * Builds the voltage values and label texts for a chart that places the value `data.ULeer` below
 * two upper limits. The two limits are the DTO's `MaxDcVoltage` and a reference system voltage
 * taken from the module. That reference is capped by the inverter's connection limits when they
 * set a maximum system voltage. The constructor runs the initializer once, and every number the
 * chart needs is then available through plain properties.
 */
using System;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.GUI
{
    public class ValidU
    {
        public double Uleer;

        public ValidU(MppPruefungDTO anObj)
        {
            InitializeFromMppPruefung( anObj );
        }

        double _MaximumForThePainting;

        public double MaximumForThePainting
        {
            get { return _MaximumForThePainting; }
            set { _MaximumForThePainting = value; }
        }

        double _DifferenzPaintingMinimumMaximum;

        public double DifferenzPaintingMinimumMaximum
        {
            get { return _DifferenzPaintingMinimumMaximum; }
            set { _DifferenzPaintingMinimumMaximum = value; }
        }

        double _MinimumForThePainting;

        public double MinimumForThePainting
        {
            get { return _MinimumForThePainting; }
            set { _MinimumForThePainting = value; }
        }

        double _DifferenzMaximumuMinimum;

        public double DifferenzMaximumuMinimum
        {
            get { return _DifferenzMaximumuMinimum; }
            set { _DifferenzMaximumuMinimum = value; }
        }
        double _DifferenzKleineresMaximumMinimum;

        public double DifferenzKleineresMaximumMinimum
        {
            get { return _DifferenzKleineresMaximumMinimum; }
            set { _DifferenzKleineresMaximumMinimum = value; }
        }

        double _Maximum;

        public double Maximum
        {
            get { return _Maximum; }
            set { _Maximum = value; }
        }
        string _MaximumText;

        public string MaximumText
        {
            get { return _MaximumText; }
            set { _MaximumText = value; }
        }
        double _Minimum;

        public double Minimum
        {
            get { return _Minimum; }
            set { _Minimum = value; }
        }
        double _KleinereMaximum;

        public double KleinereMaximum
        {
            get { return _KleinereMaximum; }
            set { _KleinereMaximum = value; }
        }
        string _TextKleineresMaximum;

        public string TextKleineresMaximum
        {
            get { return _TextKleineresMaximum; }
            set { _TextKleineresMaximum = value; }
        }

        string _Pruefstellen;

        public string Pruefstellen
        {
            get { return _Pruefstellen; }
            set { _Pruefstellen = value; }
        }

        private void InitializeFromMppPruefung( MppPruefungDTO data )
        {
            // The limits come from the shared `ModelClass.Instance`, so its inverter data must be
            // filled before this class is constructed.
            VerschaltungsGrenzen verschaltungsgrenzen = ModelClass.Instance.InverterData.Verschaltungsgrenzen;

            string MaximumTextKey = Resources.RS_SystemspannungModul;
            string KleineresMaximumTextKey = Resources.RS_SystemspannungWechselrichter;

            double obererMaxWert = data.MaxDcVoltage;

            var origUmax = ModulExtensions.MaxSystemspannung(data.Modul);
            // `newUmax` is 0 when the limits carry no maximum system voltage, and 0 below means
            // "no cap".
            var newUmax = ModelClass.Instance.InverterData.Verschaltungsgrenzen.IstMaxSystemSpannung ? 
                ModelClass.Instance.InverterData.Verschaltungsgrenzen.MaxSystemSpannung.Value :
                0;

            var referenceU = 0.0;

            // If the module has no maximum (0), `referenceU` stays 0 even when the inverter sets
            // one. For example, module 1000 and inverter 600 give 600, and module 1000 with no
            // inverter cap gives 1000.
            if (origUmax != 0)
            {
                referenceU = newUmax == 0 ? origUmax : Math.Min( origUmax, newUmax );
            }

            // When the inverter limit is the value that decides the reference, the general
            // system-voltage label replaces the module label.
            if (ModelClass.Instance.InverterData.Verschaltungsgrenzen.IstMaxSystemSpannung &&
                referenceU == ModelClass.Instance.InverterData.Verschaltungsgrenzen.MaxSystemSpannung.Value)
            {
                MaximumTextKey = Resources.RS_Systemspannung;
            }

            // A tie counts as the DTO value being the larger one.
            bool ObererWertIstGroesser = obererMaxWert >= referenceU;

            Maximum = Math.Max( obererMaxWert, referenceU );
            KleinereMaximum = Math.Min( obererMaxWert, referenceU );
            MaximumForThePainting = 1.2 * Maximum;
            // The labels follow their values. With `MaxDcVoltage` 1000 and reference 600,
            // `Maximum` is 1000 with the inverter text, and `KleinereMaximum` is 600 with the
            // `MaximumTextKey` text.
            MaximumText = ObererWertIstGroesser ? KleineresMaximumTextKey : MaximumTextKey;
            TextKleineresMaximum = ObererWertIstGroesser ? MaximumTextKey : KleineresMaximumTextKey;
            // `Minimum` is capped by the smaller limit, so `ULeer` above both limits sits at that
            // limit's height.
            Minimum = Math.Min( data.ULeer, KleinereMaximum );
            // The drawn axis reaches 20% beyond the extremes. With `ULeer` 500 and limits 600 and
            // 1000, it runs from 400 to 1200.
            MinimumForThePainting = Minimum * 0.8;
            Uleer = data.ULeer;

            // Differenzen für die Grafik berechnen
            DifferenzPaintingMinimumMaximum = MaximumForThePainting - MinimumForThePainting;
            // These offsets are measured from the bottom of the drawn axis. Continuing the
            // example, they are 800 for the full span, 600 for `Maximum` and 200 for
            // `KleinereMaximum`.
            DifferenzMaximumuMinimum = Maximum - MinimumForThePainting;
            DifferenzKleineresMaximumMinimum = KleinereMaximum - MinimumForThePainting;

            // Prüfstellenbeschreibung
            Pruefstellen = string.Format(
                Resources.RS_SpannungBeiGundT,
                Resources.RS_U0,
                verschaltungsgrenzen.TleerU.ValueAndUnit + ", " + verschaltungsgrenzen.GLeerU.ValueAndUnit );
        }
    }
}
