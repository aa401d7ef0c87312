/*
 * Simple settable implementations of the simulation's plant interfaces, so tests can describe
 * components, parameters, connections and run settings in code. Components and parts start with
 * empty lists and take parameters through a chaining With call. Connections hold two parallel
 * lists of component and port names. Contexts and connection initial values are left null.
 */
using System.Collections.Generic;
using QuareTix.Simulation;
using QuareTix.Simulation.ObjectInterface;

namespace QuareTix.Simulation.Tests
{
    // Plain plant description handed to SimulationFrameworkManager.LoadSystem(IPlant, ISimulationInfos),
    // as the application's own plant builder does.
    internal class ComponentDto : IComponent
    {
        public ComponentDto(string name, string type, string library)
        {
            Name = name; Type = type; Library = library;
            // All four lists exist from the start, so With can add to ParameterInterfaces
            // immediately.
            ParameterInterfaces = new List<IParameter>();
            StateVariableInterfaces = new List<IStateVariable>();
            PortInterfaces = new List<IPort>();
            PartInterfaces = new List<ISubComponent>();
        }

        public string Name { get; private set; }
        public string Type { get; private set; }
        public string Library { get; private set; }
        public List<IParameter> ParameterInterfaces { get; private set; }
        public List<IStateVariable> StateVariableInterfaces { get; private set; }
        public List<IPort> PortInterfaces { get; private set; }
        public List<ISubComponent> PartInterfaces { get; private set; }

        /// <summary>
        /// Adds a parameter given as text and returns the same component, so calls chain as in new
        /// ComponentDto(...).With(a, x).With(b, y). Adding a name twice keeps both entries.
        /// </summary>
        public ComponentDto With(string parameter, string value)
        {
            ParameterInterfaces.Add(new ParameterDto { Name = parameter, ValueString = value });
            return this;
        }
    }

    internal class PartDto : ISubComponent
    {
        public PartDto(string name, string type)
        {
            Name = name; Type = type;
            ParameterInterfaces = new List<IParameter>();
            StateVariableInterfaces = new List<IStateVariable>();
            PortInterfaces = new List<IPort>();
        }

        public string Name { get; private set; }
        public string Type { get; private set; }
        public List<IParameter> ParameterInterfaces { get; private set; }
        public List<IStateVariable> StateVariableInterfaces { get; private set; }
        public List<IPort> PortInterfaces { get; private set; }

        /// <summary>
        /// The same chaining as ComponentDto.With, for subcomponents.
        /// </summary>
        public PartDto With(string parameter, string value)
        {
            ParameterInterfaces.Add(new ParameterDto { Name = parameter, ValueString = value });
            return this;
        }
    }

    internal class ParameterDto : IParameter
    {
        public string Name { get; set; }
        public string ValueString { get; set; }
        /// <summary>
        /// No context is given, so the parameter carries only its text value.
        /// </summary>
        public ContextType Context { get { return null; } }
    }

    internal class StateVariableDto : IStateVariable
    {
        public string Name { get; set; }
        public string InitialValueString { get; set; }
        public ContextType Context { get { return null; } }
        public bool Logging { get; set; }
    }

    internal class ConnectionDto : IConnection
    {
        public ConnectionDto(string fromComponent, string fromPort, string toComponent, string toPort)
        {
            // Index 0 of both lists is the source and index 1 is the target, so Components[i] goes
            // with Ports[i].
            Components = new List<string> { fromComponent, toComponent };
            Ports = new List<string> { fromPort, toPort };
        }

        /// <summary>
        /// Connections built here carry no initial value.
        /// </summary>
        public string InitialValue { get { return null; } }
        public List<string> Components { get; private set; }
        public List<string> Ports { get; private set; }
    }

    internal class PlantDto : IPlant
    {
        /// <summary>
        /// The lists are get-only: tests fill them with Add but cannot replace them.
        /// </summary>
        public List<IComponent> ComponentInterfaces { get; } = new List<IComponent>();
        public List<IConnection> ConnectionInterfaces { get; } = new List<IConnection>();
    }

    internal class SimulationInfosDto : ISimulationInfos
    {
        /// <summary>
        /// The names are lower case, as the interface declares them; the tests give the times in
        /// seconds.
        /// </summary>
        public double startTime { get; set; }
        public double stopTime { get; set; }
        public double logInterval { get; set; }
        /// <summary>
        /// Both step limits are nullable; the tests here leave maximalTimeStep unset.
        /// </summary>
        public double? minimalTimeStep { get; set; }
        public double? maximalTimeStep { get; set; }
        /// <summary>
        /// Starts empty, and no test here adds options.
        /// </summary>
        public Dictionary<string, string> Options { get; } = new Dictionary<string, string>();
    }
}
