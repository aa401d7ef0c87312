/*
 * Describes a simulated plant for a time-stepping engine through read-only interfaces. A plant
 * holds components and connections, and each component holds parameters, state variables, ports
 * and sub-components. ISimulationInfos supplies the time window and options. The interfaces keep
 * values as strings, and nothing in them parses those strings. Enums give result codes and port
 * kinds, many with alias names that share one value, and two static classes fix the XML element
 * and attribute names of a plant description.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.Simulation
{
    namespace ObjectInterface
    {
        public interface IComponent
        {
            string Name { get; }

            string Type { get; }

            string Library { get; }

            List<IParameter> ParameterInterfaces { get; }

            List<IStateVariable> StateVariableInterfaces { get; }

            List<IPort> PortInterfaces { get; }

            /// <summary>
            /// Parts are typed as ISubComponent, which has no Library and no part list of its own,
            /// so nesting through these interfaces stops one level below a component.
            /// </summary>
            List<ISubComponent> PartInterfaces { get; }
        }

        public interface ISubComponent
        {
            string Name { get; }

            string Type { get; }

            List<IParameter> ParameterInterfaces { get; }

            List<IStateVariable> StateVariableInterfaces { get; }

            List<IPort> PortInterfaces { get; }
        }

        public interface IParameter
        {
            string Name { get; }

            string ValueString { get; }

            ContextType Context { get; }
        }

        public interface IStateVariable
        {
            string Name { get; }

            string InitialValueString { get; }

            ContextType Context { get; }

            bool Logging { get; }
        }

        public interface IPort
        {
            string Name { get; }

            bool Logging { get; }

            ContextType Context { get; }

            PortClassification Classification {get;}
        }

        public interface IConnection
        {
            /// <summary>
            /// The initial value is text, like parameter values and state variable initial values,
            /// so each consumer must parse it.
            /// </summary>
            string InitialValue { get; }

            List<string> Components { get; }

            List<string> Ports { get; }
        }

        public interface IPlant
        {
            List<IComponent> ComponentInterfaces { get; }

            List<IConnection> ConnectionInterfaces { get; }
        }

        public interface ISimulationInfos
        {
            double startTime { get; }

            double stopTime { get; }

            double logInterval { get; }

            /// <summary>
            /// The two step limits are nullable, so null means none was set, whereas start, stop
            /// and log interval always carry a number.
            /// </summary>
            double? minimalTimeStep { get; }

            double? maximalTimeStep { get; }

            Dictionary<string, string> Options { get; }
        }
    }

    /// <summary>
    /// Only two distinct values exist: ThrowException is 0 like Debug, and notify and Silent are 1
    /// like Release, so Silent == Release is true and code cannot tell notify from Silent; ToString
    /// on such a value may return any of its names.
    /// </summary>
    public enum ExceptionPolicy
    {
        Debug,
        Release,
        ThrowException = Debug,
        notify = Release,
        Silent = Release
    };

    public enum SimulationStatus
    {
        /// <summary>
        /// Core values count up by position from Waiting = 0 to StopSimulation = 8 and Index = 9,
        /// so inserting a member here renumbers the ones after it; the alias block below assigns
        /// explicitly and does not shift.
        /// </summary>
        Waiting,
        Success,
        Step,
        RequestTimeStepReduction,
        RequestTimeStepReductionInStep,
        RequestIteration,
        EndIterationProcessAndStep,
        EndIterationProcessAndSuccess,
        StopSimulation,
        /// <summary>Reported by no component; the engine warns about it inside an iteration.</summary>
        Index,

        // The component libraries name their results in their own words. Each name stands for the
        // engine value that its use in the component means: no progress (Waiting), a pass done
        // within the step (Step), the step done (Success), a smaller step asked (reduction), stop.
        NotReady = Waiting, TimestepUnprocessed = Waiting, NoProgress = Waiting, Invalid = Waiting,
        NoNewDataAvailable = Waiting, IncompleteInput = Waiting, WAITING_FOR_INPUT = Waiting,
        ComponentInProgress = Waiting, NotConverged = Waiting, Ok = Waiting, NoChange = Waiting,
        NotCalculated = Waiting, Normal = Waiting, Stay = Waiting, InvalidDataOrCalculation = Waiting,
        TimeLimited = Waiting, MinStep = Waiting,
        OK = Success, Successful = Success, Valid = Success, FinishedTimeStep = Success,
        Complete = Success, Done = Success, COMPUTATION_NEEDED = Success, SumNeeded = Success,
        Converged = Success, Pause = Success, ok = Success, Resolved = Success, Ready = Success,
        Continue = Success, Accept = Success, IterationFinished = Success, Finished = Success,
        GoOn = Success, ComplexAccess = Success, TimeStepCompleted = Success,
        MoreIterationNeeded = Step, Reset = Step, PartStepFinished = Step, Resume = Step, go = Step,
        Recalculate = Step, MoreIterations = Step, Incomplete = Step, Iterate = Step, RollBack = Step,
        NotFinished = Step, ReDo = Step, IterationStarted = Step, IterationNeeded = Step,
        IteratingPropertiesOfComponent = Step,
        StepSizeChanged = RequestTimeStepReduction, RepeatStepWithNewStepSize = RequestTimeStepReduction,
        Repeat = RequestTimeStepReduction, Request = RequestTimeStepReduction,
        userBreak = StopSimulation, StopSimNow = StopSimulation
    }

    public delegate void ChangeDelegate(bool state);

    public delegate void StepDelegate(int PercentSimTime, string dayOffYear);

    public delegate void SimStepDelegate();

    public interface IIterationPort
    {
        void PrepareConnectionForIteration();
    }

    public enum PortClassification
    {
        /// <summary>
        /// Members are numbered by position: Neutral 0, Input 1, Output 2, Normal 3 and so on, so
        /// OUTPUT (7) and Output (2) are different values despite the same word.
        /// </summary>
        Neutral,
        Input,
        Output,
        // Further names used by the component libraries; nothing branches on a classification.
        Normal, Unclassified, None,
        Need, OUTPUT, Offer,
        Static, Dynamic, DynamicOutput, ElectricalInput, ElectricalOutput, ClassifiedCurrentSynchronized,
        ClassifiedConstrainedConstArgs, InPort, OutPort, Conveyor, Cell
    }

    static class ValueSeparator
    {
        /// <summary>
        /// Being a const in an internal class, the character is copied into each use within this
        /// assembly at compile time.
        /// </summary>
        public const char Semicolon = ';';
    }
}

namespace QuareTix.Simulation.xmlInterface
{
    static class Nodes
    {
        /// <summary>
        /// XML names match case-sensitively, so these lowercase strings must appear exactly so in
        /// the document.
        /// </summary>
        public const string Document = "document";
        public const string Simulation = "simulation";
        public const string StartTime = "starttime";
        public const string StopTime = "stoptime";
        public const string LogInterval = "loginterval";
        public const string MinTimeStep = "minimaltimestep";
        public const string MaxTimeStep = "maximaltimestep";
        public const string Options = "options";
        public const string Logging = "logging";
        public const string EnergyBalance = "energybalance";
        public const string Plant = "plant";
        public const string Connection = "connection";
        public const string Component = "component";
        public const string Parameter = "parameter";
        public const string StateVariable = "statevariable";
        public const string Port = "port";
        public const string Part = "part";
        public const string Time = "time";
    }

    static class Attributes
    {
        /// <summary>
        /// Attribute names are looked up apart from element names, so Attributes.Logging and
        /// Nodes.Logging can share the text "logging" without clashing.
        /// </summary>
        public const string Name = "name";
        public const string AllTimeSteps = "alltimesteps";
        public const string AllValues = "allvalues";
        public const string Evaluate = "evaluate";
        public const string Type = "type";
        public const string Library = "library";
        public const string Description = "description";
        public const string InitialValue = "initialvalue";
        public const string Logging = "logging";
        public const string ComponentName = "componentname";
        public const string Version = "version";
    }
}
