using QuareTix.Simulation;
namespace QuareTix.SimulationLibrary
{
    /// <summary>
    /// This is an example of a component.
    /// </summary>
    class Example : Component
    {
        private Parameter<bool> aParameter;
        private ParameterArray<double> anArrayParameter, anotherArrayParameter;

        private StateVariable<int> aState;

        private Port<double> aPort;
        private Port<double> anInputPort;
        private AveragePort anAveragePort;

        /// <summary>
        /// The constructor is not normally defined.
        /// This constructor does the construction of the component, and is
        /// called once per component instance. There should be no side-effects or
        /// properties with behaviour within it. It is a valid place, for example,
        /// to use the QuareTix.Simulation.PortTracer to attach to a port and trace 
        /// its values during simulation.
        /// </summary>
        public Example(string name, SimulationInfo info) : base(name,info)
        { 
            //In this example we use a context type to allow for later unit conversion without problems
            aParameter = new Parameter<bool>(this, "aParameter", ExampleContext.Instance);
            // Both array parameters start from ExampleContext's initial value text and always hold
            // at least one entry.
            anArrayParameter = new ParameterArray<double>(this, "anArrayParameter", ExampleContext.Instance);
            anotherArrayParameter = new ParameterArray<double>(this, "anotherArrayParameter", ExampleContext.Instance);

            //A state variable will be remembered upon backstepping
            aState = new StateVariable<int>(this, "Mystate", info, ExampleContext.Instance);

            //Regular ports.
            aPort = new Port<double>(this, "aPort", info);
            anInputPort = new Port<double>(this, "anInputPort", info);

            anAveragePort = new AveragePort(this, "anAveragePort", info);
        }

        /// <summary>
        /// Must be implemented.
        /// You should use the Initialise() function to setup values that are
        /// needed when your component is created. 
        /// 
        /// Be very careful to not have any 'singleton' style code here. Content
        /// should not be shared between different instances of a Component during
        /// the EnegrySystem.Simulation.
        /// </summary>
        protected internal override void Initialise()
        {
            base.Initialise();
        }

        /// <summary>
        /// The SimulateTimeStep function is a must-implementation, and is typically
        /// where 90% of a Components behaviour resides.
        /// 
        /// The requestedStepSize and requestedNextStepSize are both hints to the framework
        /// and may be ignored.
        /// </summary>
        /// <param name="requestedStepSize"></param>
        /// <param name="requestedNextStepSize"></param>
        /// <returns></returns>
        protected internal override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus s = SimulationStatus.SimulationDone;

            //The ScheduledEvent or ScheduledEvents that are usually present in a Component
            //require the use of a loop-switch making use of Coroutines. Due to the presence
            //of when the backstepping points are, it is not always the case that execution restarts at the top
            //of the function. You must pay careful attention that any state variables within the component 
            //are created using the StateVariable class, and that transient variables are also reinitialised correctly
            //or a large number of problems will occur in the simulation.
            switch (loop)
            {
                case 0:
                    // Locals are recreated on every call. Only StateVariable values survive a step
                    // being repeated, as the comment above warns.
                    double anInput = 0;

                    //Some dummy behaviour to represent the value of an input port.
                    if (anInputPort.NewValueAvailable)
                    {
                        // The sign is flipped only to stand in for real input handling.
                        anInput = -anInputPort.NewValue;
                    }

                    double aTimeStep = info.StepSize;

                    bool isTrue = aParameter.Value;

                    // The next call resumes at case 1 instead of rerunning case 0.
                    loop += 1;
                    // Signals that this component has more work in the current step.
                    s = SimulationStatus.SimulationContinues;
                    break;
                case 1:
                    //This is just showing that loop can be used to
                    //deal with conditional execution of code, without
                    //there being two paths.
                    aState.Value = 10;

                    //The pattern for setting an output port
                    aPort.NewValue = 10.7;

                    // Asks the framework to repeat the step. State variables can then be reset to
                    // their remembered values.
                    s = SimulationStatus.SimulationRepeatStep;

                    //reset execution until loop is setup to 0 
                    //or else exceptions will be thrown in the simulation.
                    loop = 0;
                    break;
            }

            // This runs on every call whatever the case, using the two array parameters as arguments.
            double result = Interpolation.LinearInterpolation(anArrayParameter.Value, anotherArrayParameter.Value, info.SimulationTime, info.StepSize, info.StopTime);
            // The tolerance is 0.001, so 0.00014 compares as equal to 0.
            DoubleComparer comp = new DoubleComparer(0.001);
            if (comp.Compare(0.00014, 0) == 0)
            {
            }

            // Returns SimulationDone only when loop held neither 0 nor 1.
            return s;
        }
    }
}
