/*
 * Holds the data-sheet values of one PV module for binding and fills them with a consistent set of
 * defaults in the constructor. It also decides whether the part-load mode still fits the 2D model.
 * Only ActivePage, G2, Isc2, Uoc2, Impp2, Umpp2 and ReadOnly raise PropertyChanged; every other
 * property changes silently, so a bound view sees new values only after a refresh. The calculation
 * commands are settable properties that nothing here creates, so they must be assigned from
 * outside before use. ChangedTeillastTo2D and ChangedTeillastToPVSOL both run
 * Is2DModelPossibleCommand and then read Is2DModelPossible to see what the command changed.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using QuareTix.Common;

namespace QuareTix.PV.ViewModels
{
    public class DbPvModuleViewModel : ObservableObject, IPvModuleCalculationModel, IPvModuleVerificationModel
    {
        private int activePage;
        /// <summary>
        /// Backing fields for the second operating point (G2, Isc2, Uoc2, Impp2, Umpp2). Their
        /// properties raise PropertyChanged on every set, even when the new value equals the old
        /// one, because the setters do not compare.
        /// </summary>
        private double? available_G2;
        private double? available_impp2;
        private double? available_isc2;
        private bool available_readOnly;
        private double? available_umpp2;
        private double? available_uoc2;
        /// <summary>
        /// Backs RedEff200. Unlike the fields above, setting it raises no notification.
        /// </summary>
        private double? eta200;
        /// <summary>
        /// Backing fields of pass-through collection properties. Their setters replace the
        /// reference without raising PropertyChanged, so a view needs its own refresh to see a
        /// newly assigned collection.
        /// </summary>
        private ObservableCollection<KeyValuePair<Guid, string>> available_availableCellTypes;
        private ObservableCollection<TupelViewModel<double, double>> available_etaPointsSpline;
        /// <summary>
        /// The List-typed curve sets, both IrridFree collections and the NumericEditViewModels
        /// dictionary are never created here and stay null until assigned from outside.
        /// </summary>
        private List<ObservableCollection<TupelViewModel<double, double>>> available_etaTempPointsSpline;
        private Dictionary<string, NumericEditViewModel> available_numericEditViewModels;
        private SplineCriteriaViewModel available_UICriteria;
        private ObservableCollection<TupelViewModel<double, double>> available_uiIrridFreePointsSpline;
        private List<ObservableCollection<TupelViewModel<double, double>>> available_uiIrridPointsSpline;
        private ObservableCollection<TupelViewModel<double, double>> available_uiPointsSpline;
        private List<ObservableCollection<TupelViewModel<double, double>>> available_uiTempPointsSpline;
        private SplineCriteriaViewModel available_UPCriteria;
        private ObservableCollection<TupelViewModel<double, double>> available_upIrridFreePointsSpline;
        private List<ObservableCollection<TupelViewModel<double, double>>> available_upIrridPointsSpline;
        private ObservableCollection<TupelViewModel<double, double>> available_upPointsSpline;
        private List<ObservableCollection<TupelViewModel<double, double>>> available_upTempPointsSpline;

        public DbPvModuleViewModel()
        {
            // The defaults agree with each other. 200 over a 1675 × 1001 area (1.677 m² if
            // millimetres) at an irradiation of 1000, the value the criteria below use, gives 200
            // / 1677 ≈ 0.119, the ModuleEfficiency set next.
            SpecifiedOutputPower = 200;
            ModuleEfficiency = .119;
            Height = 1675;
            Width = 1001;
            DepthOfPanel = 38;
            WidthOfFrame = 30;
            ShortCircuitCurrent = 7.7;
            OpenCircuitVoltage = 36.1;
            VoltageCoefficient = -123;
            CurrentCoefficient = 2.6;
            MPP_Voltage = 28.3;
            MPP_Current = 7.07;
            MaxSysVoltage = 1000;
            AlphaAbsorption = .7;
            EpsilonEmisson = .85;
            Weight = 22;
            ModCap = 920;
            IAM = .95;
            OutputpowerCoefficient = -.004;
            // The second point is the first one scaled to G2 = 300 out of 1000. Currents shrink
            // almost in proportion (7.7 × 0.3 ≈ 2.3, 7.07 × 0.3 ≈ 2.12), while voltages drop only
            // slightly (36.1 to 31.381). These setters already fire PropertyChanged, before any
            // view can be listening.
            Uoc2 = 31.381;
            Isc2 = 2.3;
            Umpp2 = 25.83;
            Impp2 = 2.12;
            G2 = 300;
            // With StandardPartLoadOperation true and Is2DModelPossible left at its default false,
            // a fresh instance reports IsTeillastStandardPVSOL as true, and the Teillast checks
            // below take their first branch.
            StandardPartLoadOperation = true;
            NegTolerance = .05;
            PosTolerance = .05;
            OnlyTransformerInverter = false;
            IncreaseU0 = 0;
            CellCount = 60;
            DiodeCount = 3;
            StandardCellConnection = true;
            Framed = false;
            HorizontalMounting = false;
            // The chained assignments give the fixed and free values the same start, 1000 and 25,
            // and IsFreeValue is set true. The UI criteria below get the same numbers and differ
            // only in their three titles.
            var upCriteria = new SplineCriteriaViewModel();
            upCriteria.Irridation = upCriteria.IrridationFree = 1000;
            upCriteria.Temperature = upCriteria.TemperatureFree = 25;
            upCriteria.IsFreeValue = true;
            upCriteria.DiagrammTitle = "U_UP_der_Spline_Punkte_DIFFERENT_GEN_ELE";
            upCriteria.XAxisTitle = "I_P_V_IP";
            upCriteria.YAxisTitle = "U_P_V_UP";
            UpCriteria = upCriteria;
            var uiCriteria = new SplineCriteriaViewModel();
            uiCriteria.Irridation = uiCriteria.IrridationFree = 1000;
            uiCriteria.Temperature = uiCriteria.TemperatureFree = 25;
            uiCriteria.IsFreeValue = true;
            uiCriteria.DiagrammTitle = "U_UI_der_Spline_Punkte_(Modul)_DIFFERENT_GEN_E";
            uiCriteria.XAxisTitle = "I";
            uiCriteria.YAxisTitle = "U";
            UICriteria = uiCriteria;
            // Only these four collections exist after construction. Since ObservableCollection
            // raises CollectionChanged, later adding or removing points is what a bound view
            // observes, not reassignment.
            AvailableCellTypes = new ObservableCollection<KeyValuePair<Guid, string>>();
            this.EtaPointsSpline = new ObservableCollection<TupelViewModel<double, double>>();
            this.UpPointsSpline = new ObservableCollection<TupelViewModel<double, double>>();
            this.UiPointsSpline = new ObservableCollection<TupelViewModel<double, double>>();
        }
        #region もパラメータの計算もしない場合に設定したパラメータ

        public int ActivePage
        {
            get
            {
                return activePage;
            }
            set
            {
                activePage = value;
                RaisePropertyChanged("ActivePage");
            }
        }

        public double? AlphaAbsorption
        {
            get;
            set;
        }

        public ObservableCollection<KeyValuePair<Guid, string>> AvailableCellTypes
        {
            get { return available_availableCellTypes; }
            set { available_availableCellTypes = value; }
        }

        public double? BruttoFlaeche
        {
            get;
            set;
        }
        /// <summary>
        /// None of the commands is created in this class, so each stays null until the owner
        /// assigns it. Is2DModelPossibleCommand must be set before ChangedTeillastTo2D or
        /// ChangedTeillastToPVSOL runs, because they call Execute on it directly.
        /// </summary>
        public System.Windows.Input.ICommand CalculateBruttoAreaCommand
        {
            get;
            set;
        }

        public System.Windows.Input.ICommand CalculateEfficiencyCommand
        {
            get;
            set;
        }

        public System.Windows.Input.ICommand CalculateStandardPartLoadOperationCommand
        {
            get;
            set;
        }

        public System.Windows.Input.ICommand CalculatePartLoadValues
        {
            get;
            set;
        }

        public System.Windows.Input.ICommand CalculateUodTCommand
        {
            get;
            set;
        }

        public System.Windows.Input.ICommand CalculatedIscdTCommand
        {
            get;
            set;
        }

        public System.Windows.Input.ICommand Is2DModelPossibleCommand
        {
            get;
            set;
        }

        public int CellCount
        {
            get;
            set;
        }

        public double? CurrentCoefficient
        {
            get;
            set;
        }

        public double? DepthOfPanel
        {
            get;
            set;
        }

        public int DiodeCount
        {
            get;
            set;
        }

        public double? EpsilonEmisson
        {
            get;
            set;
        }

        public double? Eta1000Stc
        {
            get;
            set;
        }

        public ObservableCollection<TupelViewModel<double, double>> EtaPointsSpline
        {
            get { return available_etaPointsSpline; }
            set { available_etaPointsSpline = value; }
        }


        public List<ObservableCollection<TupelViewModel<double, double>>> EtaTempPointsSpline
        {
            get { return available_etaTempPointsSpline; }
            set { available_etaTempPointsSpline = value; }
        }

        public double? Eta_PartLoad
        {
            get;
            set;
        }

        public double? FillFactorPartLoad
        {
            get;
            set;
        }

        public double? FillFactorStc
        {
            get;
            set;
        }

        public bool Framed
        {
            get;
            set;
        }


        public double? G2
        {
            get
            {
                return available_G2;
            }

            set
            {
                available_G2 = value;
                RaisePropertyChanged("G2");

            }
        }

        public double? Height
        {
            get;
            set;
        }
        public bool HorizontalMounting
        {
            get;
            set;
        }

        public double? IAM
        {
            get;
            set;
        }

        /// <summary>
        /// ID and PV_CellTypeID are never set here, so they hold Guid.Empty until assigned.
        /// </summary>
        public Guid ID
        {
            get;
            set;
        }

        public double? Impp2
        {
            get
            {
                return available_impp2;
            }
            set
            {
                available_impp2 = value;
                RaisePropertyChanged("Impp2");
            }
        }

        public double? IncreaseU0
        {
            get;
            set;
        }

        public bool IsIscdTProz
        {
            get;
            set;
        }

        public bool IsUocdTProz
        {
            get;
            set;
        }

        public double? Isc2
        {
            get
            {
                return available_isc2;
            }
            set
            {
                available_isc2 = value;
                RaisePropertyChanged("Isc2");
            }
        }

        /// <summary>
        /// IscdT and UocdT are non-nullable and start at 0, unlike the nullable coefficients above.
        /// </summary>
        public double IscdT
        {
            get;
            set;
        }

        public double? MPP_Current
        {
            get;
            set;
        }

        public double? MPP_Voltage
        {
            get;
            set;
        }

        public double? MaxSysVoltage
        {
            get;
            set;
        }

        public double? ModCap
        {
            get;
            set;
        }

        public double ModuleEfficiency
        {
            get;
            set;
        }

        public double? NegTolerance
        {
            get;
            set;
        }

        public Dictionary<string, NumericEditViewModel> NumericEditViewModels
        {
            get { return available_numericEditViewModels; }
            set { available_numericEditViewModels = value; }
        }

        public bool OnlyTransformerInverter
        {
            get;
            set;
        }

        public double? OpenCircuitVoltage
        {
            get;
            set;
        }

        public double? OutputpowerCoefficient
        {
            get;
            set;
        }

        public Guid PV_CellTypeID
        {
            get;
            set;
        }

        public double? PosTolerance
        {
            get;
            set;
        }

        public string PvBildSenkrecht
        {
            get;
            set;
        }

        public bool ReadOnly
        {
            get
            {
                return available_readOnly;
            }

            set
            {
                available_readOnly = value;
                this.RaisePropertyChanged("ReadOnly");
            }
        }

        /// <summary>
        /// Getter and setter only pass through eta200, with no default and no notification, so it
        /// reads null until assigned.
        /// </summary>
        public double? RedEff200
        {
            get
            {
                return eta200;
            }
            set
            {
                eta200 = value;
            }
        }


        public double? ShortCircuitCurrent
        {
            get;
            set;
        }

        public double? SpecifiedOutputPower
        {
            get;
            set;
        }

        public bool StandardCellConnection
        {
            get;
            set;
        }

        public bool StandardPartLoadOperation
        {
            get;
            set;
        }

        /// <summary>
        /// Starts false. IsStandardPartLoad2DModelPossible relies on Is2DModelPossibleCommand
        /// updating this property, since it reads the property again right after Execute.
        /// </summary>
        public bool Is2DModelPossible
        {
            get;
            set;
        }

        public SplineCriteriaViewModel UICriteria
        {
            get { return available_UICriteria; }
            set { available_UICriteria = value; }
        }

        public ObservableCollection<TupelViewModel<double, double>> UiIrridFreePointsSpline
        {
            get { return available_uiIrridFreePointsSpline; }
            set { available_uiIrridFreePointsSpline = value; }
        }


        public List<ObservableCollection<TupelViewModel<double, double>>> UiIrridPointsSpline
        {
            get { return available_uiIrridPointsSpline; }
            set { available_uiIrridPointsSpline = value; }
        }

        public ObservableCollection<TupelViewModel<double, double>> UiPointsSpline
        {
            get { return available_uiPointsSpline; }
            set { available_uiPointsSpline = value; }
        }

        public List<ObservableCollection<TupelViewModel<double, double>>> UiTempPointsSpline
        {
            get { return available_uiTempPointsSpline; }
            set { available_uiTempPointsSpline = value; }
        }

        public double? Umpp2
        {
            get
            {
                return available_umpp2;
            }
            set
            {
                available_umpp2 = value;
                RaisePropertyChanged("Umpp2");
            }
        }

        public double? Uoc2
        {
            get
            {
                return available_uoc2;
            }
            set
            {
                available_uoc2 = value;
                RaisePropertyChanged("Uoc2");
            }
        }

        public double UocdT
        {
            get;
            set;
        }

        public SplineCriteriaViewModel UpCriteria
        {
            get { return available_UPCriteria; }
            set { available_UPCriteria = value; }
        }

        public ObservableCollection<TupelViewModel<double, double>> UpIrridFreePointsSpline
        {
            get { return available_upIrridFreePointsSpline; }
            set { available_upIrridFreePointsSpline = value; }
        }

        public List<ObservableCollection<TupelViewModel<double, double>>> UpIrridPointsSpline
        {
            get { return available_upIrridPointsSpline; }
            set { available_upIrridPointsSpline = value; }
        }

        public ObservableCollection<TupelViewModel<double, double>> UpPointsSpline
        {
            get { return available_upPointsSpline; }
            set { available_upPointsSpline = value; }
        }

        public List<ObservableCollection<TupelViewModel<double, double>>> UpTempPointsSpline
        {
            get { return available_upTempPointsSpline; }
            set { available_upTempPointsSpline = value; }
        }

        public double? VoltageCoefficient
        {
            get;
            set;
        }

        public double? Weight
        {
            get;
            set;
        }

        public double? Width
        {
            get;
            set;
        }

        public double? WidthOfFrame
        {
            get;
            set;
        }
        #endregion もパラメータの計算もしない場合に設定したパラメータ


        #region パラメータの計算に必要なパラメータ
        /// <summary>
        /// None of the properties in this group gets a default in the constructor, so each stays
        /// null until set from outside.
        /// </summary>
        public double? Egap
        {
            get;
            set;
        }
        /// <summary>
        /// Anti-Refflection layer
        /// </summary>
        public double? M1
        {
            get;
            set;
        }
        /// <summary>
        /// glass
        /// </summary>
        public double? M2
        {
            get;
            set;
        }
        /// <summary>
        /// Anti-Refflection layer
        /// </summary>
        public double? C1
        {
            get;
            set;
        }
        /// <summary>
        /// glass
        /// </summary>
        public double? C2
        {
            get;
            set;
        }
        public double? CS1
        {
            get;
            set;
        }
        public double? CS2
        {
            get;
            set;
        }
        public double? Rs
        {
            get;
            set;
        }
        public double? Rp
        {
            get;
            set;
        }
        public double? Iph
        {
            get;
            set;
        }

        public double? NrOfCellsPerString
        {
            get;
            set;
        }
        public double? NrOfStrings
        {
            get;
            set;
        }

        #endregion パラメータの計算に必要なパラメータ

        /// <summary>
        /// A null BruttoFlaeche formats as an empty placeholder, giving "~ m²". F2 rounds to two
        /// places in the current culture, so 1.676675 becomes "~1.68 m²" where the decimal
        /// separator is a dot.
        /// </summary>
        public string BruttoAreaAsString()
        {
            return string.Format("~{0:F2} m²", BruttoFlaeche);
        }
        /// <summary>
        /// The stored value is printed as it is, not multiplied by 100, so the output is a true
        /// percent only if FillFactorPartLoad already holds one; null prints "~ %".
        /// FillFactorStcAsString below follows the same rule.
        /// </summary>
        public string FillFactorPartLoadAsString()
        {
            return string.Format("~{0:F2} %", FillFactorPartLoad);
        }
        public string FillFactorStcAsString()
        {
            return string.Format("~{0:F2} %", FillFactorStc);
        }
        /// <summary>
        /// Setzt Standard-Setting anhand der Methode <see cref="Is2DModelPossibleCommand"/> 
        /// </summary>
        /// <returns>Gibt als string "Fehler_2D" zurück, falls 2D-Modell nicht mehr auf "Komplett" gesetzt werden kann.
        /// Ansonsten als Rückgabestring "Fehler_PV-Sol", falls <see cref="StandardPartLoadOperation"/> =>  <see cref="Is2DModelPossible"/> = false gesetzt werden soll
        /// <para>Ansonsten: empty string</para></returns>
        private string IsStandardPartLoad2DModelPossible()
        {
            // Only a change of Is2DModelPossible made by the command is reported here. Starting
            // from false, a true afterwards returns the 2D marker; if it stays false, control
            // falls through to the empty string.
            if (StandardPartLoadOperation == true && Is2DModelPossible == false)
            {
                this.Is2DModelPossibleCommand.Execute(null);
                if (Is2DModelPossible == true)
                    return "Fehler_2D";
            }
            else if (StandardPartLoadOperation == true && Is2DModelPossible == true)
            {
                // Starting from true, the command turning it false yields the other marker, the
                // one ChangedTeillastToPVSOL tests. If it stays true, the result is the empty
                // string.
                this.Is2DModelPossibleCommand.Execute(null);
                if (Is2DModelPossible == false)
                    return "Fehler_PV-Sol";
            }
            // Also reached when StandardPartLoadOperation is false, and in that case the command
            // is not executed at all.
            return "";
        }

        /// <summary>
        /// ControlLogic-method for Calculate => 2D-Model possible (again)
        /// </summary>
        /// <returns>Test-Method: Checking 2D-possibilities <br/><see cref="IsStandardPartLoad2DModelPossible"/> resultstring = "Fehler_2D"
        /// </returns>
        public bool ChangedTeillastTo2D()
        {
            // Each call runs the command again, so calling this and then ChangedTeillastToPVSOL
            // executes it twice, and the second call sees the state the first left. Starting from
            // Standard true and 2D false, a command that sets 2D true makes this return true. A
            // following ChangedTeillastToPVSOL then enters the second branch.
            string x = IsStandardPartLoad2DModelPossible();
            return x.Equals("Fehler_2D");
        }
        /// <summary>
        /// ControlLogic-method for Calculate => 2D-Model possible (again)
        /// </summary>
        /// <returns>Test-Method: Checking 2D-possibilities <br/><see cref="IsStandardPartLoad2DModelPossible"/> resultstring = "Fehler_PV-Sol"
        /// </returns>
        public bool ChangedTeillastToPVSOL()
        {
            // The private method never returns null, so calling Equals on its result cannot throw.
            // This returns true only when the command has just switched Is2DModelPossible from
            // true to false.
            string x = IsStandardPartLoad2DModelPossible();
            return x.Equals("Fehler_PV-Sol");
        }

        public bool IsTeillastStandard2D()
        {
            // Pure reads with no command call. This and IsTeillastStandardPVSOL are never both
            // true, and both are false whenever StandardPartLoadOperation is false.
            return StandardPartLoadOperation == true && Is2DModelPossible == true ? true : false;
        }
        public bool IsTeillastStandardPVSOL()
        {
            return StandardPartLoadOperation == true && Is2DModelPossible == false ? true : false;
        }
    }
}
