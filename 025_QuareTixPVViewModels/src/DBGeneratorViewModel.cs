/*
 * Holds the editable state of one generator dataset: its phase count, AC ratings, chosen fuel,
 * fuel-consumption points with their spline, and the fuel and phase choices keyed by ID. The
 * constructor creates both point collections and both lookup dictionaries so they start empty
 * rather than null. Only ActivePage and ReadOnly call RaisePropertyChanged; replacing any other
 * property gives no notification. RecalculateGeneratorFuelConsumptionsSpline is assigned from
 * outside, since nothing here sets it.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Input;

namespace QuareTix.PV.ViewModels
{
    public class DBGeneratorViewModel : ObservableObject
    {
        public DBGeneratorViewModel()
        {
            GeneratorFuelConsumptionValues = new ObservableCollection<TupelViewModel<Double, Double>>();
            GeneratorFuelConsumptionsSpline = new ObservableCollection<TupelViewModel<Double, Double>>();

            AvailableFuels = new Dictionary<Guid, String>();
            AvailablePhases = new Dictionary<Int32, String>();
        }


        public Guid ID { get; set; }
        public Int32 NumberOfPhases { get; set; }

        public Double AC_MaxPower { get; set; }
        public Double AC_RatedCurrent { get; set; }
        public Double AC_RatedPower { get; set; }
        public Double AC_RatedVoltage { get; set; }

        public Guid SelectedFuelID { get; set; }
        public ObservableCollection<TupelViewModel<Double, Double>> GeneratorFuelConsumptionValues { get; set; }
        public ObservableCollection<TupelViewModel<Double, Double>> GeneratorFuelConsumptionsSpline { get; set; }
        
        public Dictionary<Guid, String> AvailableFuels { get; set; }
        public Dictionary<Int32, String> AvailablePhases { get; set; }

        /// <summary>
        /// The constructor does not create this dictionary, so it stays null until a caller assigns
        /// it.
        /// </summary>
        public Dictionary<String, NumericEditViewModel> NumericEditViewModels { get; set; }
        /// <summary>
        /// Each assignment raises the notification, even when the value has not changed.
        /// </summary>
        public Int32 ActivePage { get { return activePage; } set { activePage = value; RaisePropertyChanged("ActivePage"); } }
        public Boolean ReadOnly { get { return readOnly; } set { readOnly = value; RaisePropertyChanged("ReadOnly"); } }

        public ICommand RecalculateGeneratorFuelConsumptionsSpline { get; set; }


        private Int32 activePage;
        private Boolean readOnly;

    }
}
