/*
 * Holds the editable data of one grid-connected inverter record for a view: DC input, AC output,
 * efficiency, DC limits, protection and wiring values, each a plain property over its own private
 * field. The constructor creates empty collections for MPP trackers, efficiency points and caption
 * lists. NumericEditViewModels and the three commands stay null until a caller assigns them. Only
 * ReadOnly and ActivePage call RaisePropertyChanged; the other setters just store the value and
 * send no notification.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Input;

namespace QuareTix.PV.ViewModels
{
    public class DbInverterGridConViewModel : ObservableObject
    {
        int _activePage;
        /// <summary>
        /// Backs ReadOnly, one of the only two properties that notify on change.
        /// </summary>
        bool _readOnly;
        /// <summary>
        /// The fields from here through _anzPhasen each back exactly one public property, but the
        /// field names differ from the property names, so trace a value through its property.
        /// </summary>
        double _PDCAPP;
        double _PDCMaxPowerConverter;
        double _PACPP;
        double _PACMaximum;
        double _UstartDC;
        double _PSTANDBY;
        double _PNACHT;
        double _ETAMPP20;
        double _ETAMPP100;
        double _UDCmax;
        double _IDCmax;
        double _UDCnenn;
        double _ETAeu;
        double _ETAcec;
        int _anzPhasen;

        bool _transformatorvorhanden;


        double _ERWUdc;

        
        /// <summary>
        /// A double although it backs DC_InputCount; no rounding or range check is applied here.
        /// </summary>
        double _eingangsanzahlDC;

        
        double _QSQRmin;
        double _QSQRmax;
        
        bool _DC_Trennschalter;
        
        /// <summary>
        /// Null until assigned, because the constructor does not set it.
        /// </summary>
        string _IP_Schutzklasse;
        double _QADRmin;
        double _QADRmax;
        int _parallelbetrieb;
        Guid _id;

        /// <summary>
        /// Not created by the constructor, so it stays null until a caller sets
        /// NumericEditViewModels, and any lookup on it before then throws.
        /// </summary>
        Dictionary<string, NumericEditViewModel> _numericEditViewModels;
        
        ObservableCollection<DBMppTracker> _mppTracker;
        ObservableCollection<TupelViewModel<double, double>> _efficiencyPointsSpline;
        ObservableCollection<TupelViewModel<double, double>> _efficiencyPoints;
        /// <summary>
        /// The three command fields are null until they are assigned from outside; this class holds
        /// no command logic of its own.
        /// </summary>
        ICommand _reCalculateEfficiencyPointsSpline;
        ICommand _changeNumberOfMppTracker;
        ICommand _equalizeAllMppTrackerValues;
        /// <summary>
        /// The caption lists are plain List&lt;string&gt; and raise no collection-change events
        /// when entries are added or removed.
        /// </summary>
        List<string> _mppGridCaptions;
        /// <summary>
        /// Stored separately from MppTracker.Count; nothing in this class keeps the two values in
        /// step.
        /// </summary>
        int _numberOfMppTracker;
        List<string> _parallelModeCaptions;
        List<string> _gridConnectionCpations;

        /// <summary>
        /// Конструктор
        /// </summary>
        public DbInverterGridConViewModel()
        {
            // Creating each list here lets bindings and callers enumerate them at once, empty,
            // without null checks.
            MppTracker = new ObservableCollection<DBMppTracker>();
            EfficiencyPointsSpline = new ObservableCollection<TupelViewModel<double, double>>();
            EfficiencyPoints = new ObservableCollection<TupelViewModel<double, double>>();
            MppGridCaptions = new List<string>();
            ParallelModeCaptions = new List<string>();
            GridConnectionCpations = new List<string>();
        }

        /// <summary>
        /// //Настройки ввода Gleichstrom (DC)
        /// </summary>
        public double DC_PowerRating
        {
            // Plain get and set with no validation and no notification; every scalar property
            // below follows this pattern except ReadOnly and ActivePage.
            get { return _PDCAPP; }
            set { _PDCAPP = value; }
        }
        /// <summary>
        /// //Максимальная мощность инвертора DC 
        /// </summary>
        public double MaxDC_Power
        {
            get { return _PDCMaxPowerConverter; }
            set { _PDCMaxPowerConverter = value; }
        }

        

        /// <summary>
        /// Настройки выхода Wechselstrom (AC)
        /// </summary>
        public double AC_PowerRating
        {
            get { return _PACPP; }
            set { _PACPP = value; }
        }
        public double MaxAC_Power
        {
            get { return _PACMaximum; }
            set { _PACMaximum = value; }
        }
        public double FeedInFrom
        {
            get { return _UstartDC; }
            set { _UstartDC = value; }
        }
        public double StandbyConsumption
        {
            get { return _PSTANDBY; }
            set { _PSTANDBY = value; }
        }
        public double NightConsumption
        {
            get { return _PNACHT; }
            set { _PNACHT = value; }
        }

        /// <summary>
        ///Кпд (КПД)
        /// </summary>
        public double MatchingEtaMPP20
        {
            get { return _ETAMPP20; }
            set { _ETAMPP20 = value; }
        }
        public double MatchingEtaMPP100
        {
            get { return _ETAMPP100; }
            set { _ETAMPP100 = value; }
        }

        /// <summary>
        /// Электротехнические детали DC
        /// </summary>
        public double MaxInputVoltageDC
        {
            get { return _UDCmax; }
            set { _UDCmax = value; }
        }
        public double MaxCurrentDC
        {
            get { return _IDCmax; }
            set { _IDCmax = value; }
        }
        public double NominalVoltageDC
        {
            get { return _UDCnenn; }
            set { _UDCnenn = value; }
        }
        public double EtaEU
        {
            get { return _ETAeu; }
            set { _ETAeu = value; }
        }
        public double EtaCEC
        {
            get { return _ETAcec; }
            set { _ETAcec = value; }
        }
        public int NumberOfPhases
        {
            get { return _anzPhasen; }
            set { _anzPhasen = value; }
        }


        /// <summary>
        /// Защита
        /// </summary>
        public bool WithTransformer
        {
            get { return _transformatorvorhanden; }
            set { _transformatorvorhanden = value; }
        }

        public double ChangeOfEtaDependentOnVoltage
        {
            get { return _ERWUdc; }
            set { _ERWUdc = value; }
        }
        public double DC_InputCount
        {
            get { return _eingangsanzahlDC; }
            set { _eingangsanzahlDC = value; }
        }
        public double MinWireCrossSectionDC
        {
            get { return _QSQRmin; }
            set { _QSQRmin = value; }
        }
        public double MaxWireCrossSectionDC
        {
            get { return _QSQRmax; }
            set { _QSQRmax = value; }
        }
        
        public bool DC_IsolationSwitch
        {
            get { return _DC_Trennschalter; }
            set { _DC_Trennschalter = value; }
        }
        
        public string IP_ProtectionClass
        {
            get { return _IP_Schutzklasse; }
            set { _IP_Schutzklasse = value; }
        }
        public double MinWireCrossSectionAC
        {
            get { return _QADRmin; }
            set { _QADRmin = value; }
        }
        public double MaxWireCrossSectionAC
        {
            get { return _QADRmax; }
            set { _QADRmax = value; }
        }
        public int ParalellOperating
        {
            get { return _parallelbetrieb; }
            set { _parallelbetrieb = value; }
        }
        public Guid ID
        {
            get { return _id; }
            set { _id = value; }
        }

        /// <summary>
        /// The setter replaces the whole dictionary reference; this class never reads the
        /// dictionary itself.
        /// </summary>
        public Dictionary<string, NumericEditViewModel> NumericEditViewModels
        {
            get { return _numericEditViewModels; }
            set { _numericEditViewModels = value; }
        }
        /// <summary>
        /// Replacing the collection through this setter raises no notification, while adding to or
        /// removing from the existing ObservableCollection notifies that collection's own
        /// observers.
        /// </summary>
        public ObservableCollection<DBMppTracker> MppTracker
        {
            get { return _mppTracker; }
            set { _mppTracker = value; }
        }

        /// <summary>
        /// Both efficiency lists hold pairs of doubles; nothing in this class fills either list or
        /// links one to the other.
        /// </summary>
        public ObservableCollection<TupelViewModel<double, double>> EfficiencyPointsSpline
        {
            get { return _efficiencyPointsSpline; }
            set { _efficiencyPointsSpline = value; }
        }

        public ObservableCollection<TupelViewModel<double, double>> EfficiencyPoints
        {
            get { return _efficiencyPoints; }
            set { _efficiencyPoints = value; }
        }

        public ICommand ReCalculateEfficiencyPointsSpline
        {
            get { return _reCalculateEfficiencyPointsSpline; }
            set { _reCalculateEfficiencyPointsSpline = value; }
        }
        public ICommand ChangeNumberOfMppTracker
        {
            get { return _changeNumberOfMppTracker; }
            set { _changeNumberOfMppTracker = value; }
        }
        public ICommand EqualizeAllMppTrackerValues
        {
            get { return _equalizeAllMppTrackerValues; }
            set { _equalizeAllMppTrackerValues = value; }
        }

        public List<string> MppGridCaptions
        {
            get { return _mppGridCaptions; }
            set { _mppGridCaptions = value; }
        }

        public int NumberOfMppTracker
        {
            get { return _numberOfMppTracker; }
            set { _numberOfMppTracker = value; }
        }

        public List<string> ParallelModeCaptions
        {
            get { return _parallelModeCaptions; }
            set { _parallelModeCaptions = value; }
        }

        public List<string> GridConnectionCpations
        {
            get { return _gridConnectionCpations; }
            set { _gridConnectionCpations = value; }
        }

        public bool ReadOnly
        {
            get { return _readOnly; }
            // The value is assigned before the notification, so a PropertyChanged handler that
            // reads ReadOnly sees the new value; the notification fires even when the value has
            // not changed.
            set { _readOnly = value; RaisePropertyChanged("ReadOnly"); }
        }
        public int ActivePage
        {
            get { return _activePage; }
            // Uses the same order as ReadOnly; the string passed must match the property name
            // exactly, or bindings to ActivePage will not refresh.
            set { _activePage = value; RaisePropertyChanged("ActivePage"); }
        }
    }
}
