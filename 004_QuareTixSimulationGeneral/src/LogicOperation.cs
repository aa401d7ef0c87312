/*
 * Combines two integer inputs with AND, OR or XOR each time step, writing the result to Out. The
 * operation is chosen once in Initialise from the OperationType string, and SimulateTimeStep only
 * computes when both inputs carry new values.
 */
using System;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;
using QuareTix.SimulationLibrary;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// The Logic operation 
    /// </summary>
    public class LogicOperation : Component
    {
        public Parameter<string> OperationType;

        public Port<int> In1;
        public Port<int> In2;
        public Port<int> Out;

        /// <summary>
        /// Set in Initialise and read by SimulateTimeStep on every step.
        /// </summary>
        private myOperationPossibilitiesEnum operationPossibilitiesEnum;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public LogicOperation(string name, SimulationInfo info)
            : base(name, info)
        {
            OperationType = new Parameter<string>(this, "OperationType");
            In1 = new Port<int>(this, "In1", info, YesNo.Instance, PortClassification.Input);
            In2 = new Port<int>(this, "In2", info, YesNo.Instance, PortClassification.Input);
            Out = new Port<int>(this, "Out", info, YesNo.Instance, PortClassification.Output);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();
            // Any string other than exactly "OR" or "XOR", including "AND", selects AND, because
            // the comparison is ordinal and case-sensitive.
            operationPossibilitiesEnum = myOperationPossibilitiesEnum.AND; //initialisation with default
            if (OperationType.Value.Equals("OR")) operationPossibilitiesEnum = myOperationPossibilitiesEnum.OR; // override default
            if (OperationType.Value.Equals("XOR")) operationPossibilitiesEnum = myOperationPossibilitiesEnum.XOR; // override default
        }
        
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            if (In1.NewValueAvailable && In2.NewValueAvailable)
            {
                
                switch (operationPossibilitiesEnum)
			    {
                    case myOperationPossibilitiesEnum.OR:
                        {
                            // Any nonzero input counts as true here; for example, 0 and 3 give 1.
                            if (In1.NewValue == 0 && In2.NewValue == 0)   Out.NewValue = 0; 
                            else                                          Out.NewValue = 1;
                            break;
                        };
                    case myOperationPossibilitiesEnum.XOR:
                        {
                            // For 0/1 inputs, (1,1) and (0,0) give 0 and mixed pairs give 1; other
                            // values such as (2,2) fall through to 1.
                            if ( (In1.NewValue * In2.NewValue == 1) || (In1.NewValue + In2.NewValue == 0) ) Out.NewValue = 0; 
                            else                                          Out.NewValue = 1;
                            break;
                        };
                      
                    default:
                        {
                            // The product acts as AND for 0/1 inputs; other values pass through,
                            // for example 2 and 1 give 2.
                            Out.NewValue = In1.NewValue * In2.NewValue;
                            break;
                        }
			    }
                
                
                return SimulationStatus.Success;
            }
                // Out keeps whatever it had before, since nothing is written when either input is
                // missing.
                return SimulationStatus.NoNewDataAvailable;
        }

        private enum myOperationPossibilitiesEnum
        {
            AND = 0,
            OR = 1,
            XOR = 2
        }
    }
}
