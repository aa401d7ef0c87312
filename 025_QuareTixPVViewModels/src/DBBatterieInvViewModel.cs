/*
 * Holds the values behind one editing form as plain properties: float, double, int and bool
 * values, two observable lists of number pairs, and a string-keyed dictionary of
 * NumericEditViewModel objects. It has no constructor and no logic, so every value starts at its
 * type default and the collections start as null. ReadOnly and ActivePage are the only properties
 * that raise change notifications, through RaisePropertyChanged inherited from ObservableObject.
 * All the other setters just store what they are given.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace QuareTix.PV.ViewModels
{
    public class DBBatterieInvViewModel : ObservableObject
    {
        /// <summary>
        /// Accepts any int, including negative values. No range is checked here.
        /// </summary>
        private int _ActivePage;
        /// <summary>
        /// The explicit false is the same as the default value for a bool field.
        /// </summary>
        private bool _ReadOnly = false;

        /// <summary>
        /// These float fields are not set anywhere in this class, so each one reads 0 until a
        /// caller assigns it.
        /// </summary>
        private float _AC_RatedVoltage;
        private float _AC_RatedPower_25C;
        private float _AC_30MinPower;
        private float _AC_60MinPower;
        private float _AC_MaxGenCurrent;

        private float _Batt_MaxInputVoltage;
        private float _Batt_MinInputVoltage;
        private float _Batt_RatedInputVoltage;
        private float _Batt_MaxCapacity;
        private float _Batt_MinCapacity;
        private float _Batt_RatedCurrent;
        private float _Batt_MaxCurrent;

        /// <summary>
        /// These two are double while the fields around them are float. No check keeps From at or
        /// below To.
        /// </summary>
        private double _AC_RatedVoltageFrom;
        private double _AC_RatedVoltageTo;
        private float _Consumption_WithoutLast;
        private float _Consumption_Standby;

        /// <summary>
        /// All three flags start false. Nothing here links a flag to its matching MaxNumberParallel
        /// value.
        /// </summary>
        private bool _Can1PhaseSystems;
        private bool _Can2PhaseSystems;
        private bool _Can3PhaseSystems;

        /// <summary>
        /// Negative or zero counts are accepted as given.
        /// </summary>
        private int _MaxNumberParallel1Phase;
        private int _MaxNumberParallel2Phase;
        private int _MaxNumberParallel3Phase;

        /// <summary>
        /// Both lists stay null until something assigns them. Adding items before that throws a
        /// NullReferenceException.
        /// </summary>
        private ObservableCollection<TupelViewModel<double, double>> _EfficiencyPointsSpline;
        private ObservableCollection<TupelViewModel<double, double>> _EfficiencyPoints;

        /// <summary>
        /// Null until assigned. Keys use the default string comparer, so lookups are
        /// case-sensitive. Indexing with a missing key throws KeyNotFoundException, and TryGetValue
        /// avoids that.
        /// </summary>
        private Dictionary<string, NumericEditViewModel> _NumericEditViewModels;

        /// <summary>
        /// Like every setter down to NumericEditViewModels, this one only stores the value and
        /// raises no PropertyChanged event.
        /// </summary>
        public float AC_RatedVoltage
        {
            get { return _AC_RatedVoltage; }
            set { _AC_RatedVoltage = value; }
        }

        public float AC_RatedPower_25C
        {
            get { return _AC_RatedPower_25C; }
            set { _AC_RatedPower_25C = value; }
        }

        public float AC_30MinPower
        {
            get { return _AC_30MinPower; }
            set { _AC_30MinPower = value; }
        }

        public float AC_60MinPower
        {
            get { return _AC_60MinPower; }
            set { _AC_60MinPower = value; }
        }

        public float AC_MaxGenCurrent
        {
            get { return _AC_MaxGenCurrent; }
            set { _AC_MaxGenCurrent = value; }
        }

        public float Batt_MaxInputVoltage
        {
            get { return _Batt_MaxInputVoltage; }
            set { _Batt_MaxInputVoltage = value; }
        }

        public float Batt_MinInputVoltage
        {
            get { return _Batt_MinInputVoltage; }
            set { _Batt_MinInputVoltage = value; }
        }

        public float Batt_RatedInputVoltage
        {
            get { return _Batt_RatedInputVoltage; }
            set { _Batt_RatedInputVoltage = value; }
        }

        public float Batt_MaxCapacity
        {
            get { return _Batt_MaxCapacity; }
            set { _Batt_MaxCapacity = value; }
        }

        public float Batt_MinCapacity
        {
            get { return _Batt_MinCapacity; }
            set { _Batt_MinCapacity = value; }
        }

        public float Batt_RatedCurrent
        {
            get { return _Batt_RatedCurrent; }
            set { _Batt_RatedCurrent = value; }
        }

        public float Batt_MaxCurrent
        {
            get { return _Batt_MaxCurrent; }
            set { _Batt_MaxCurrent = value; }
        }

        public float Consumption_WithoutLast
        {
            get { return _Consumption_WithoutLast; }
            set { _Consumption_WithoutLast = value; }
        }

        public float Consumption_Standby
        {
            get { return _Consumption_Standby; }
            set { _Consumption_Standby = value; }
        }

        public double AC_RatedVoltageFrom
        {
            get { return _AC_RatedVoltageFrom; }
            set { _AC_RatedVoltageFrom = value; }
        }

        public double AC_RatedVoltageTo
        {
            get { return _AC_RatedVoltageTo; }
            set { _AC_RatedVoltageTo = value; }
        }

        public bool Can1PhaseSystems
        {
            get { return _Can1PhaseSystems; }
            set { _Can1PhaseSystems = value; }
        }

        public bool Can2PhaseSystems
        {
            get { return _Can2PhaseSystems; }
            set { _Can2PhaseSystems = value; }
        }

        public bool Can3PhaseSystems
        {
            get { return _Can3PhaseSystems; }
            set { _Can3PhaseSystems = value; }
        }

        public int MaxNumberParallel1Phase
        {
            get { return _MaxNumberParallel1Phase; }
            set { _MaxNumberParallel1Phase = value; }
        }

        public int MaxNumberParallel2Phase
        {
            get { return _MaxNumberParallel2Phase; }
            set { _MaxNumberParallel2Phase = value; }
        }

        public int MaxNumberParallel3Phase
        {
            get { return _MaxNumberParallel3Phase; }
            set { _MaxNumberParallel3Phase = value; }
        }

        /// <summary>
        /// The collection raises CollectionChanged for added or removed items. Replacing the whole
        /// collection here raises nothing, so a binding that holds the old instance keeps showing
        /// it.
        /// </summary>
        public ObservableCollection<TupelViewModel<double, double>> EfficiencyPointsSpline
        {
            get { return _EfficiencyPointsSpline; }
            set { _EfficiencyPointsSpline = value; }
        }

        public ObservableCollection<TupelViewModel<double, double>> EfficiencyPoints
        {
            get { return _EfficiencyPoints; }
            set { _EfficiencyPoints = value; }
        }

        /// <summary>
        /// Replacing the dictionary raises no notification. Edits to its entries do not notify
        /// listeners either, because Dictionary has no change events.
        /// </summary>
        public Dictionary<string, NumericEditViewModel> NumericEditViewModels
        {
            get { return _NumericEditViewModels; }
            set { _NumericEditViewModels = value; }
        }

        public bool ReadOnly
        {
            get { return _ReadOnly; }
            set 
            {
                _ReadOnly = value;
                // The value is stored before the event is raised, so handlers read the new value.
                // The event fires even when the value has not changed. The string must match the
                // property name exactly.
                RaisePropertyChanged("ReadOnly");
            }
        }

        public int ActivePage
        {
            get { return _ActivePage; }
            set 
            {
                _ActivePage = value;
                // No bounds check is made against the number of pages. The event fires on every
                // set, even when the same value is set again.
                RaisePropertyChanged("ActivePage");
            }
        }
    }
}
