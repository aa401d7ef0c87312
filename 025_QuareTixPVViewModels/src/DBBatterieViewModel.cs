/*
 * Holds the editable data of one battery record for a data-bound view: plain numeric and Guid
 * properties, Guid-to-text lookup tables, keyed numeric edit view models, two tuple lists and two
 * commands. The constructor creates every collection, so they start empty rather than null. The
 * two commands stay null until a caller assigns them. Among the properties, only ActivePage raises
 * PropertyChanged when set.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Input;
using QuareTix.Common;
using System.Windows;

namespace QuareTix.PV.ViewModels
{
    public class DBBatterieViewModel : ObservableObject
    {
        public DBBatterieViewModel()
        {
            // Each lookup maps a Guid key to its display text; a Dictionary raises no change
            // events, so entries added after binding are not announced to the view.
            AvailableApplications = new Dictionary<Guid, string>();
            AvailableNorms = new Dictionary<Guid, string>();
            AvailableConstructions = new Dictionary<Guid, string>();
            AvailableTypes = new Dictionary<Guid, string>();
            AvailableFenceConstruction = new Dictionary<Guid, string>();
            NumericEditViewModels = new Dictionary<string, NumericEditViewModel>();
            // ObservableCollection reports adds and removals, unlike the dictionaries above; the
            // spline list pairs two doubles, while the other pairs a string with a double.
            CapactiyCurrentSpline = new ObservableCollection<TupelViewModel<double, double>>();
            CapactiyCurrent = new ObservableCollection<TupelViewModel<string, double>>();
        }

        public Guid ID { get; set; }
        public double RatedCapacity { get; set; }
        public double ChargeEfficiency { get; set; }
        public double DischargeEfficiency { get; set; }
        public double Selfdischarge { get; set; }
        public double RatedVoltage { get; set; }
        public double InternalResistance { get; set; }
        public double Length { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }
        public double Weight { get; set; }
        public double HeatCapacity { get; set; }
        public double LifeCycles { get; set; }
        public double NumberOfCellsSerie { get; set; }
        public double NumberOfCellsParallel { get; set; }
        public bool ReadOnly { get; set; }
        public Guid SelBatterieTypeID { get; set; }
        public Guid SelApplicationID { get; set; }
        public Guid SelNormID { get; set; }
        public Guid SelConstructionID { get; set; }
        public Guid SelFenceConstructionID { get; set; }
        public double RatedVoltageCalculated { get; set; }

        public Dictionary<Guid, string> AvailableApplications { get; set; }
        public Dictionary<Guid, string> AvailableNorms { get; set; }
        public Dictionary<Guid, string> AvailableConstructions { get; set; }
        public Dictionary<Guid, string> AvailableTypes { get; set; }
        public Dictionary<Guid, string> AvailableFenceConstruction { get; set; }
        /// <summary>
        /// Backing field for ActivePage, 0 until a value is set.
        /// </summary>
        private int _activePage;
        public int ActivePage
        {
            get
            {
                return _activePage;
            }
            set
            {
                // The value is stored and the event raised even when it is unchanged, so setting
                // the same page again still notifies listeners.
                _activePage = value;
                RaisePropertyChanged("ActivePage");
            }
        }
        /// <summary>
        /// Keyed by string; the constructor supplies an empty dictionary.
        /// </summary>
        public Dictionary<string, NumericEditViewModel> NumericEditViewModels { get; set; }
        public ObservableCollection<TupelViewModel<double, double>> CapactiyCurrentSpline { get; set; }
        public ObservableCollection<TupelViewModel<string, double>> CapactiyCurrent { get; set; }
        /// <summary>
        /// The constructor leaves both commands null, so one must be assigned before it is bound or
        /// executed.
        /// </summary>
        public ICommand ReCalculateCapactiyCurrentSpline { get; set; }
        public ICommand ReCalculateRatedVoltage { get; set; }
    }
}
