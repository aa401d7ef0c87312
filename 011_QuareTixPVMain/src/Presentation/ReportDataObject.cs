/*
 * Holds the images, result tables and economy data a report is built from, as plain get/set
 * properties over private fields. The constructor creates empty dictionaries for the Guid-keyed
 * horizon, photo plan, roof plan and module degradation images. It also sets a blank logo with
 * visibility off. Schaltschema, Schaltplan, EconomyData, SimulationsBilder and both result tables
 * stay null until a caller assigns them. Setters do no checks and store the given reference as is.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using QuareTix.PV.Main.Economy;
using static QuareTix.PV.Main.Results.ResultsGroup;

namespace QuareTix.PV.Main.Presentation
{
    public class ReportDataObject
    {
        private Bitmap _Schaltschema;
        private Bitmap _Firmenlogo;
        private bool _FirmenlogoVisible;
        private Dictionary<Guid, Bitmap> _PhotoplanBilder;
        private Dictionary<Guid, Bitmap> _DachplanBilder;
        private Bitmap _Schaltplan;
        private EconomyWrapper _EconomyData;
        private Dictionary<Guid, Bitmap> _Horizontbild;
        /// <summary>
        /// Keyed by the bitmap itself, with a string per image, unlike the Guid-keyed image maps;
        /// the constructor does not create it, so it is null until set.
        /// </summary>
        private Dictionary<Bitmap, String> _SimulationsBilder;
        private ResultsTable _SimulationsErgebnisse;
        private ResultsTable _EnergieBilanz;
        /// <summary>
        /// Typed as Image rather than Bitmap, so any Image subclass can be stored here.
        /// </summary>
        private Dictionary<Guid, Image> _ModuldegradationBilder;

        public ReportDataObject()
        {
            Horizontbild = new Dictionary<Guid, Bitmap>();
            PhotoplanBilder = new Dictionary<Guid, Bitmap>();
            DachplanBilder = new Dictionary<Guid, Bitmap>();
            ModuldegradationBilder = new Dictionary<Guid, Image>();
            // A 2x2 placeholder keeps Firmenlogo non-null before a real logo is assigned;
            // FirmenlogoVisible stays false until a caller sets it.
            Firmenlogo = new Bitmap(2, 2);
            FirmenlogoVisible = false;
        }

        public Bitmap Schaltschema
        {
            get { return _Schaltschema; }
            set { _Schaltschema = value; }
        }

        public Bitmap Firmenlogo
        {
            get { return _Firmenlogo; }
            set { _Firmenlogo = value; }
        }

        public Boolean FirmenlogoVisible
        {
            get { return _FirmenlogoVisible; }
            set { _FirmenlogoVisible = value; }
        }

        public Dictionary<Guid, Bitmap> PhotoplanBilder
        {
            get { return _PhotoplanBilder; }
            set { _PhotoplanBilder = value; }
        }

        public Dictionary<Guid, Bitmap> DachplanBilder
        {
            get { return _DachplanBilder; }
            set { _DachplanBilder = value; }
        }

        public Bitmap Schaltplan
        {
            get { return _Schaltplan; }
            set { _Schaltplan = value; }
        }

        public EconomyWrapper EconomyData
        {
            get { return _EconomyData; }
            set { _EconomyData = value; }
        }

        public Dictionary<Guid, Bitmap> Horizontbild
        {
            get { return _Horizontbild; }
            set { _Horizontbild = value; }
        }

        public Dictionary<Bitmap, String> SimulationsBilder
        {
            get { return _SimulationsBilder; }
            set { _SimulationsBilder = value; }
        }

        /// <summary>
        /// Both ResultsTable properties are null until assigned, so readers must set or check them
        /// before use.
        /// </summary>
        public ResultsTable SimulationsErgebnisse
        {
            get { return _SimulationsErgebnisse; }
            set { _SimulationsErgebnisse = value; }
        }

        public ResultsTable EnergieBilanz
        {
            get { return _EnergieBilanz; }
            set { _EnergieBilanz = value; }
        }

        public Dictionary<Guid, Image> ModuldegradationBilder
        {
            get { return _ModuldegradationBilder; }
            set { _ModuldegradationBilder = value; }
        }
    }
}
