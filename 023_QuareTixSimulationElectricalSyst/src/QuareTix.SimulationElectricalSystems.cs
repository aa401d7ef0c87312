#pragma warning disable 1591

namespace QuareTix.SimulationElectricalSystems
{
    using QuareTix.Simulation;
    using QuareTix.Simulation.MathHelpers;
    
    
    /// <summary>
    /// Model class LiIonBatterie.
    /// </summary>
    /// <remarks>
    /// This is a container for model LiIonBatterie. It creates instances of the local variables that are visible to the solver and
    /// wires them up with the variables of the model. Namely these are:
    /// 
    /// - Parameters
    /// - State variables
    /// - Ports
    /// - Tables
    /// 
    /// It also implements interface methods so that the solver can find relevant information in this model. These methods are:
    /// 
    /// - Simulate for each time step or each sub step and task respectively.
    /// - Get input ports that want to receive new values and to which some valid sources are assigned to.
    /// - Assign the new computed values for the local variables to the variables of the model.
    /// </remarks>
    public partial class LiIonBatterie
    {
        
        // Enumerations
        
        public enum AktivMaterial : int
        {
            
            /// <summary>
            /// Value 0, read through AktivMaterialSwitch in Initialise. It picks the LiFePO4
            /// coefficient set in every HelpFunction curve. The coefficient switches only have
            /// cases for the two members of this enum. Any other integer in AktivMaterialSwitch
            /// leaves the default arrays in place, and those are too short for the indices that are
            /// read next, so the switch must be 0 or 1. Adding a member means adding a case to
            /// every HelpFunction switch.
            /// </summary>
            LiFePO4 = 0,
            
            /// <summary>
            /// Value 1 selects the LiNiO2 coefficient set. For this material HelpFunctiongam uses a
            /// closed-form exponential instead of a quadratic and returns early. Every other curve
            /// uses the same polynomial shapes as LiFePO4, just with different coefficients. The
            /// integer values are part of the parameter contract, because Initialise casts
            /// AktivMaterialSwitch straight to this enum without validation. Renumbering the
            /// members would silently swap the curves for existing parameter sets.
            /// </summary>
            LiNiO2 = 1,
        }
        
        // State Variables
        
        /// <summary>
        /// State Variable Zyklenbelastung.
        /// </summary>
        public StateVariable<double> Zyklenbelastung;
        
        /// <summary>
        /// State Variable ZyklenbelastungBeimTausch.
        /// </summary>
        public StateVariable<double> ZyklenbelastungBeimTausch;
        
        /// <summary>
        /// State Variable BatterieTausch.
        /// </summary>
        public StateVariable<int> BatterieTausch;
        
        /// <summary>
        /// State Variable CBat.
        /// </summary>
        public StateVariable<double> CBat;
        
        /// <summary>
        /// State Variable CBatSelfDischarge.
        /// </summary>
        public StateVariable<double> CBatSelfDischarge;
        
        /// <summary>
        /// State Variable CBatStep.
        /// </summary>
        public StateVariable<double> CBatStep;
        
        /// <summary>
        /// State Variable CBatCharged.
        /// </summary>
        public StateVariable<double> CBatCharged;
        
        /// <summary>
        /// State Variable CBatDischarged.
        /// </summary>
        public StateVariable<double> CBatDischarged;
        
        /// <summary>
        /// State Variable CBatMax.
        /// </summary>
        public StateVariable<double> CBatMax;
        
        /// <summary>
        /// State Variable CDisRated.
        /// </summary>
        public StateVariable<double> CDisRated;
        
        /// <summary>
        /// State Variable CRate.
        /// </summary>
        public StateVariable<double> CRate;
        
        /// <summary>
        /// State Variable CRateRated.
        /// </summary>
        public StateVariable<double> CRateRated;
        
        /// <summary>
        /// State Variable DOD.
        /// </summary>
        public StateVariable<double> DOD;
        
        /// <summary>
        /// State Variable DODSum.
        /// </summary>
        public StateVariable<double> DODSum;
        
        /// <summary>
        /// State Variable Energy.
        /// </summary>
        public StateVariable<double> Energy;
        
        /// <summary>
        /// State Variable IBat.
        /// </summary>
        public StateVariable<double> IBat;
        
        /// <summary>
        /// State Variable IBatRated.
        /// </summary>
        public StateVariable<double> IBatRated;
        
        /// <summary>
        /// State Variable ICell.
        /// </summary>
        public StateVariable<double> ICell;
        
        /// <summary>
        /// State Variable PCell.
        /// </summary>
        public StateVariable<double> PCell;
        
        /// <summary>
        /// State Variable PReqCell.
        /// </summary>
        public StateVariable<double> PReqCell;
        
        /// <summary>
        /// State Variable Ri.
        /// </summary>
        public StateVariable<double> Ri;
        
        /// <summary>
        /// State Variable SOH.
        /// </summary>
        public StateVariable<double> SOH;
        
        /// <summary>
        /// State Variable VBat.
        /// </summary>
        public StateVariable<double> VBat;
        
        /// <summary>
        /// State Variable VCell.
        /// </summary>
        public StateVariable<double> VCell;
        
        /// <summary>
        /// State Variable VCellStep.
        /// </summary>
        public StateVariable<double> VCellStep;
        
        /// <summary>
        /// State Variable VDrop.
        /// </summary>
        public StateVariable<double> VDrop;
        
        /// <summary>
        /// State Variable vexpFunction.
        /// </summary>
        public StateVariable<double> vexpFunction;
        
        /// <summary>
        /// State Variable vexptopFunction.
        /// </summary>
        public StateVariable<double> vexptopFunction;
        
        /// <summary>
        /// State Variable vocFunction.
        /// </summary>
        public StateVariable<double> vocFunction;
        
        // Parameters
        
        /// <summary>
        /// Parameter CBatRated.
        /// </summary>
        public Parameter<double> CBatRated;
        
        /// <summary>
        /// Parameter DODRated.
        /// </summary>
        public Parameter<double> DODRated;
        
        /// <summary>
        /// Parameter NumCelPar.
        /// </summary>
        public Parameter<int> NumCelPar;
        
        /// <summary>
        /// Parameter NumCelSer.
        /// </summary>
        public Parameter<int> NumCelSer;
        
        /// <summary>
        /// Parameter RiRated.
        /// </summary>
        public Parameter<double> RiRated;
        
        /// <summary>
        /// Parameter VBatRated.
        /// </summary>
        public Parameter<double> VBatRated;
        
        /// <summary>
        /// Parameter SelfDischarge.
        /// </summary>
        public Parameter<double> SelfDischarge;
        
        /// <summary>
        /// Parameter Weight.
        /// </summary>
        public Parameter<double> Weight;
        
        /// <summary>
        /// Parameter AktivMaterialSwitch.
        /// </summary>
        public Parameter<int> AktivMaterialSwitch;
        
        /// <summary>
        /// Parameter ZyklenDOD.
        /// </summary>
        public ParameterArray<double> ZyklenDOD;
        
        /// <summary>
        /// Parameter ZyklenAnzahl.
        /// </summary>
        public ParameterArray<double> ZyklenAnzahl;
        
        // Ports
        
        /// <summary>
        /// Port PReq.
        /// </summary>
        public Port<double> PReq;
        
        /// <summary>
        /// Port CBatOut.
        /// </summary>
        public Port<double> CBatOut;
        
        /// <summary>
        /// Port PBat.
        /// </summary>
        public Port<double> PBat;
        
        /// <summary>
        /// Port SOCOut.
        /// </summary>
        public Port<double> SOCOut;
    }
}
#pragma warning restore 1591
