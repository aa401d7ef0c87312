/*
 * Builds, from the shared project model, one calculation entry per cable, filled with inverter
 * figures, and one entry per MPP cable, filled with MPP current, voltage and nominal power of the
 * module areas. The factory first runs Init on the cable data and then walks each cable and its
 * MPP cable list in order. The n-th MPP cable is paired with the n-th entry of the inverter's MPP
 * validation list. KabelToCalculate sums generator power weighted by each inverter's Haeufigkeit.
 * EinKabelToCalculate.Copy transfers cable lengths, cross sections and materials into another
 * entry's models, and the string cable class lists connection options between an MPP tracker and
 * its strings.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Units;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Cable
{
    /// <summary>
    /// Static factory; it reads only ModelClass.Instance and keeps no state between calls.
    /// </summary>
    internal class KabelToCalculateFactory
    {
        /// <summary>
        /// Builds the cables to calculate from the cable data of the current project.
        /// </summary>
        public static KabelToCalculate Create()
        {
            // Init runs on the shared cable data before Kabelliste is enumerated, so the loop
            // reads the list as it stands after that call.
            ModelClass.Instance.KabelData.Init();
            var kabelToCalculate = new KabelToCalculate();

            foreach (AKabel kabel in ModelClass.Instance.KabelData.Kabelliste)
            {
                var einKabel = new EinKabelToCalculate(kabel);
                kabelToCalculate.ErweiterungDerKabel.Add(einKabel);

                var verschalteteModulfelder = new ModuleAreaList(kabel.Verschaltung.ConnectedModulAreaIDs);
                var inverter = kabel.Wechselrichter.Inverter;
                einKabel.AnzahlEinspeisephasen = inverter.NumberOfPhases;
                einKabel.DCInputCount = (int)inverter.DcInputCount;
                // The kilowatt rating is converted to its SI value and split over phases and grid
                // voltage; for example 10 kW gives 10000 / 3 phases / 230 ≈ 14.5.
                einKabel.MaxCurrentAC = UnitExtension.ToSIValue(inverter.MaxAcPower, Unit.Kilowatt) / inverter.NumberOfPhases / ModelClass.Instance.ACNetz.NetzSpannung.Value;
                einKabel.HasTansformer = inverter.WithTransformer;
                // ENS is set to false for every cable here, whatever the inverter data says.
                einKabel.HasENS = false;
                einKabel.WrDescription = inverter.Name;
                // Only the first connected module area id is kept, so the list must hold at least
                // one id or the indexer throws.
                einKabel.ModulfeldId = kabel.Verschaltung.ConnectedModulAreaIDs[0];
                einKabel.ModulfeldName = verschalteteModulfelder.Bezeichnung;

                WrObj wechselrichter = kabel.Wechselrichter;
                // The validation's MppValidListe is indexed below by the same position n as the
                // MPP cable list, so both lists are expected to line up in order and count.
                var validation = new ValidationWr(wechselrichter, new ModuleAreaList(wechselrichter.ConnectedModulAreaIDs));
                ValidationMPPList mppValidListe = validation.MppValidListe;
                var modulfelder = new ModuleAreaList(wechselrichter.ConnectedModulAreaIDs);
                einKabel.Generatorleistung = modulfelder.GeneratorLeistung(wechselrichter.VerschalteteModuleProModulfeld);
                // The AC rating is multiplied by 1000 to fill the property whose name says W; 5
                // gives 5000.
                einKabel.NennleistungAcinW = wechselrichter.Inverter.AcPowerRating * 1000d;

                for (int n = 0; n < kabel.MppKabelListe.Count; n++)
                {
                    MppKabel mppKabel = kabel.MppKabelListe[n];
                    var stringKabel = new EinStringKabelToCalculate(mppKabel);

                    // With more than one string the option list always starts with the GAK entry,
                    // so it is empty only for zero or one string.
                    List<string> optionen = stringKabel.VerschaltungsoptionenZwischenMPPundStrangNeu(stringKabel.GetNumberOfStrings(), einKabel.DCInputCount);
                    if (optionen.Count == 0)
                        stringKabel.Model.DCVerknüpfung = -1;
                    // This check runs after the empty-options check, so when both apply the 0
                    // overwrites the -1.
                    if (stringKabel.GetNumberOfStrings() > einKabel.DCInputCount)
                        stringKabel.Model.DCVerknüpfung = 0;

                    einKabel.ErweiterungDerStringKabel.Add(stringKabel);

                    // The module area of the n-th validated MPP decides which area's current,
                    // voltage and power this string cable gets.
                    Guid moduleAreaId = mppValidListe[n].Mpp.ModuleAreaID;
                    stringKabel.StromImMpp = modulfelder.Strom(moduleAreaId);
                    stringKabel.SpannungImMpp = modulfelder.Spannung(moduleAreaId);
                    stringKabel.Nennleistung = modulfelder.NennleistungInKW(moduleAreaId);
                    stringKabel.BezugsText = mppKabel.MppTracker.BezugsText;
                }
            }
            return kabelToCalculate;
        }
    }

    /// <summary>
    /// Holds the calculation entries produced by the factory, one per cable.
    /// </summary>
    public class KabelToCalculate
    {
        #region Fields

        private List<EinKabelToCalculate> _erweiterungDerKabel;

        #endregion

        public KabelToCalculate()
        {
            // The list is created here so the factory can Add to it directly.
            this.ErweiterungDerKabel = new List<EinKabelToCalculate>();
        }

        /// <summary>
        /// The extension of cables to be calculated.
        /// </summary>
        public List<EinKabelToCalculate> ErweiterungDerKabel
        {
            get { return _erweiterungDerKabel; }
            set { _erweiterungDerKabel = value; }
        }

        ///<summary>
        ///The sum of generator powers for all cables.
        ///</summary>
        public double Generatorleistung
        {
            // Each cable's generator power counts once per inverter instance; 5000 with
            // Haeufigkeit 2 plus 3000 with Haeufigkeit 1 gives 13000, and an empty list gives 0.
            get { return this.ErweiterungDerKabel.Sum(a => a.Generatorleistung * a.Haeufigkeit); }
        }
    }

    /// <summary>
    /// Per-cable calculation values; the factory sets most of them once, while Model keeps the live
    /// cable being edited.
    /// </summary>
    public class EinKabelToCalculate
    {
        #region Fields

        private int _AnzahlEinspeisephasen;
        private int _DCInputCount;
        private double _MaxCurrentAC;
        private bool _HasTransformer;
        private bool _HasENS;
        private List<EinStringKabelToCalculate> _ErweiterungDerStringKabel;
        private double _Generatorleistung;
        private AKabel _Model;
        private Guid _ModulfeldId;
        private String _ModulfeldName;
        private double _NennleistungAcinW;
        private String _WrDescription;

        #endregion
        #region Constructor

        public EinKabelToCalculate(AKabel aModel)
        {
            // The string cable list is created before Model is set, so it is never null after
            // construction.
            _ErweiterungDerStringKabel = new List<EinStringKabelToCalculate>();
            this.Model = aModel;
        }

        #endregion

        /// <summary>
        /// Count of input phases.
        /// </summary>
        public int AnzahlEinspeisephasen { get { return this._AnzahlEinspeisephasen; } set { this._AnzahlEinspeisephasen = value; } }

        /// <summary>
        /// Count of DC inputs.
        /// </summary>
        public int DCInputCount { get { return this._DCInputCount; } set { this._DCInputCount = value; } }

        public double MaxCurrentAC { get { return this._MaxCurrentAC; } set { this._MaxCurrentAC = value; } }

        /// <summary>
        /// True, if it exists a transformator between inverter and grid, else false.
        /// </summary>
        public bool HasTansformer { get { return this._HasTransformer; } set { this._HasTransformer = value; } }

        public bool HasENS { get { return this._HasENS; } set { this._HasENS = value; } }

        public List<EinStringKabelToCalculate> ErweiterungDerStringKabel { get { return this._ErweiterungDerStringKabel; } set { this._ErweiterungDerStringKabel = value; } }

        public double Generatorleistung { get { return this._Generatorleistung; } set { this._Generatorleistung = value; } }

        public int Haeufigkeit
        {
            get
            {
                // Read live from the model's inverter on every access rather than stored, so it
                // follows later changes to the inverter.
                return Model.Wechselrichter.Haeufigkeit;
            }
        }

        public AKabel Model { get { return this._Model; } set { this._Model = value; } }

        public Guid ModulfeldId { get { return this._ModulfeldId; } set { this._ModulfeldId = value; } }

        public String ModulfeldName { get { return this._ModulfeldName; } set { this._ModulfeldName = value; } }

        public double NennleistungAcinW { get { return this._NennleistungAcinW; } set { this._NennleistungAcinW = value; } }

        public String VerschaltungsText
        {
            get
            {
                // Inverter name followed by the instance count, e.g. "name 3x".
                return string.Format("{0} {1}x", WrDescription, Haeufigkeit);
            }
        }

        public String WrDescription { get { return this._WrDescription; } set { this._WrDescription = value; } }

        /// <summary>
        /// Copies the values into this entry's Model objects, so the underlying cable data changes;
        /// computed values such as Generatorleistung are left untouched.
        /// </summary>
        public void Copy(EinKabelToCalculate copyValues)
        {
            Model.QuerschnittAc.Value = copyValues.Model.QuerschnittAc.Value;
            Model.KabellaengeAc.Value = copyValues.Model.KabellaengeAc.Value;
            Model.KabelMaterialAC = copyValues.Model.KabelMaterialAC;

            // Only indices present in both lists are copied; with 4 string cables here and 2 in
            // the source, the last 2 keep their own values.
            for (int i = 0; i < System.Math.Min(ErweiterungDerStringKabel.Count, copyValues.ErweiterungDerStringKabel.Count); i++ )
            {
                this.ErweiterungDerStringKabel[i].Model.KabellaengeDc.Value = copyValues.ErweiterungDerStringKabel[i].Model.KabellaengeDc.Value;
                this.ErweiterungDerStringKabel[i].Model.KabellaengeString.Value = copyValues.ErweiterungDerStringKabel[i].Model.KabellaengeString.Value;
                this.ErweiterungDerStringKabel[i].Model.QuerschnittDc.Value = copyValues.ErweiterungDerStringKabel[i].Model.QuerschnittDc.Value;
                this.ErweiterungDerStringKabel[i].Model.QuerschnittString.Value = copyValues.ErweiterungDerStringKabel[i].Model.QuerschnittString.Value;
                this.ErweiterungDerStringKabel[i].Model.DCKabelMaterial = copyValues.ErweiterungDerStringKabel[i].Model.DCKabelMaterial;
                this.ErweiterungDerStringKabel[i].Model.StringKabelMaterial = copyValues.ErweiterungDerStringKabel[i].Model.StringKabelMaterial;
            }
        }
    }

    /// <summary>
    /// One MPP cable with its MPP current, voltage, nominal power and reference text.
    /// </summary>
    public class EinStringKabelToCalculate
    {
        #region Fields

        private string _BezugsText;
        private MppKabel _model;
        private double _nennleistung;
        private double _Spannungimmpp;
        private double _Stromimmpp;

        #endregion

        #region Constructor

        public EinStringKabelToCalculate(MppKabel aModel)
        {
            this.Model = aModel;
        }

        #endregion
        /// <summary>
        /// The connection text to the MPP the string belongs to.
        /// </summary>
        public string BezugsText { get { return this._BezugsText; } set { this._BezugsText = value; } }

        /// <summary>
        /// The cable model of the MPP tracker.
        /// </summary>
        public MppKabel Model { get { return this._model; } set { this._model = value; } }

        /// <summary>
        /// The nominal power of the string.
        /// </summary>
        public double Nennleistung { get { return this._nennleistung; } set { this._nennleistung = value; } }

        /// <summary>
        /// The voltage in MPP.
        /// </summary>
        public double SpannungImMpp { get { return this._Spannungimmpp; } set { this._Spannungimmpp = value; } }

        /// <summary>
        /// The current in MPP
        /// </summary>
        public double StromImMpp { get { return this._Stromimmpp; } set { this._Stromimmpp = value; } }

        /// <summary>
        /// Returns the number of strings followed by the localized word for string or strings.
        /// </summary>
        /// <returns>Local resource based information.</returns>
        public string GetStringText()
        {
            // The plural resource is used only for more than one string, so both 0 and 1 take the
            // singular word.
            return string.Format("{0}x {1}", this.Model.MppTracker.Strings, this.Model.MppTracker.Strings > 1 ? Properties.Resources.RS_Straenge : Properties.Resources.RS_Strang);
        }

        public int GetNumberOfStrings()
        {
            return this.Model.MppTracker.Strings;
        }

        /// <summary>
        /// For two or more strings the list starts with gak; above 2 * nMax nothing else is added,
        /// otherwise pair connector counts are appended as text.
        /// </summary>
        public List<string> GetVerschaltungsoptionenZwischenMPPundStrang(int nStränge, int nMax, string gak, string paarTStecker)
        {
            List<string> liste = new List<string>();

            if (nStränge <= 1) return liste;
            liste.Add(gak);

            if (nStränge > 2 * nMax) return liste;

            // For up to nMax strings, n steps down by 2 and each even part gives a count: 5
            // strings yield "2 x" and then "1 x".
            if (nStränge <= nMax)
            {
                int n = nStränge;
                int n2 = 0;
                while (n > 1)
                {
                    int n1 = n - n % 2;
                    if ((n1 != n2))
                    {
                        liste.Add(n1 / 2 + " x " + paarTStecker);
                        n2 = n1;
                    }
                    n -= 2;
                }
                return liste;
            }

            //nStraenge > nMax
            if (nStränge == 2 * nMax)
            {
                int n = 2 * nMax;
                liste.Add(n / 2 + " x " + paarTStecker);
                return liste;
            }

            // Between nMax and 2 * nMax, a is the fewest pairs and b the most; 5 strings with nMax
            // 4 give a = 2 and b = 4, so "1 x" and "2 x".
            if ((nStränge > nMax) && (nStränge < 2 * nMax))
            {
                int a = 2 * (nStränge - nMax);
                int b = nStränge - nStränge % 2;
                liste.Add(a / 2 + " x " + paarTStecker);
                if (a != b) liste.Add(b / 2 + " x " + paarTStecker);
            }
            return liste;
        }

        /// <summary>
        /// GAK is listed for two or more strings; then, for c from 1 to half the string count, c
        /// pair connectors are offered when nStraenge - c does not exceed nMaxEingang.
        /// </summary>
        public List<string> VerschaltungsoptionenZwischenMPPundStrangNeu(int nStraenge, int nMaxEingang)
        {
            var verschaltungsListe = new List<string>();
            if (nStraenge > 1) verschaltungsListe.Add(Resources.RS_GAK);
            for (int i = 0; i < (nStraenge / 2); i++)
            {
                int c = i + 1;
                int x = nStraenge - c;
                // Example with 5 strings and 3 inputs: c = 1 leaves 4 and is skipped, and c = 2
                // leaves 3 and is added, so the list is GAK and "2 x".
                if (x <= nMaxEingang) 
                verschaltungsListe.Add(string.Format("{0} x {1}", c, Resources.RS_PaarTStecker));
            }
            return verschaltungsListe;
        }
    }

}
