/*
 * Builds a simulation Plant from business-side plant and settings interfaces.
 * Interface2SimulationPlant first turns the settings into a SimulationInfo, then adds every
 * component with its parameters, state variables, ports and sub-components, and only then wires
 * connections. Connections look components up by name in the plant, so they need the components to
 * be added first. Each helper changes and returns the same Plant instance.
 */
namespace QuareTix.Simulation.ObjectInterface
{
    using HiddenStrings;
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Runtime.CompilerServices;

    internal class InterfaceConverter
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Plant Interface2SimulationPlant(IPlant businessPlant, ISimulationInfos simulationInfos)
        {
            // The plant's Info created here is later passed to each component the factory builds
            // in AddComponents.
            Plant plant = new Plant(this.CreateSimulationInfo(simulationInfos));
            plant = this.AddComponents(plant, businessPlant.ComponentInterfaces);
            plant = this.AddConnections(plant, businessPlant.ConnectionInterfaces);
            return plant;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private SimulationInfo CreateSimulationInfo(ISimulationInfos c)
        {
            string str;
            string str2;
            // Both flags stay false when their option key is absent from Options.
            bool logDebugInformation = false;
            bool logDetailedLocalDebugInformation = false;
            if (c.Options.TryGetValue(HiddenStringTable.Get(0x1128), out str))
            {
                // Convert.ToBoolean accepts only "true" or "false", ignoring case and surrounding
                // whitespace; any other text throws a FormatException.
                logDebugInformation = Convert.ToBoolean(str, CultureInfo.InvariantCulture);
            }
            if (c.Options.TryGetValue(HiddenStringTable.Get(0x1144), out str2))
            {
                logDetailedLocalDebugInformation = Convert.ToBoolean(str2, CultureInfo.InvariantCulture);
            }
            // The constructor takes the detailed flag first, which comes from the second option
            // lookup.
            SimulationInfo info = new SimulationInfo(logDetailedLocalDebugInformation, logDebugInformation);
            // With both step limits set, both are used; with only a minimal step, logInterval is
            // used as the maximal step; without a minimal step, the three-argument controller is
            // used and any maximal step is ignored.
            TimeController timeControl = c.minimalTimeStep.HasValue ? (c.maximalTimeStep.HasValue ? new TimeController(c.startTime, c.stopTime, c.logInterval, c.minimalTimeStep.Value, c.maximalTimeStep.Value) : new TimeController(c.startTime, c.stopTime, c.logInterval, c.minimalTimeStep.Value, c.logInterval)) : new TimeController(c.startTime, c.stopTime, c.logInterval);
            info.SetTimeControler(timeControl);
            return info;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private Plant AddComponents(Plant c, List<IComponent> newPlantsComponents)
        {
            Component result = null;
            foreach (IComponent component2 in newPlantsComponents)
            {
                // Parameters, state variables and ports below are then looked up by name on this
                // freshly created component.
                result = ComponentFactory.Instance.CreateComponent(component2.Name, component2.Type, component2.Library, c.Info);
                c.AddComponent(result);
                foreach (IParameter parameter in component2.ParameterInterfaces)
                {
                    Parameter parameter2 = result.GetParameter(parameter.Name);
                    parameter2.SetValueFromString(parameter.ValueString);
                }
                foreach (IStateVariable variable in component2.StateVariableInterfaces)
                {
                    StateVariable variable2 = result.GetStateVariable(variable.Name);
                    // A null initial value keeps the component's own initial value, but the
                    // logging flag is copied either way.
                    if (variable.InitialValueString != null)
                    {
                        variable2.SetInitalValueFromString(variable.InitialValueString);
                    }
                    variable2.LogThis = variable.Logging;
                }
                foreach (IPort port in component2.PortInterfaces)
                {
                    Port port2 = result.GetPort(port.Name);
                    port2.LogThis = port.Logging;
                }
                foreach (ISubComponent component3 in component2.PartInterfaces)
                {
                    // Each sub-component is created against its parent component, result.
                    SubComponent subComponent = ComponentFactory.Instance.CreateSubComponent(result, component3.Name, component3.Type);
                    // Sub-component lists may be null and are then skipped, whereas the top-level
                    // component's lists are iterated without a check.
                    if (component3.ParameterInterfaces != null)
                    {
                        foreach (IParameter parameter3 in component3.ParameterInterfaces)
                        {
                            Parameter parameter4 = subComponent.GetParameter(parameter3.Name);
                            parameter4.SetValueFromString(parameter3.ValueString);
                        }
                    }
                    if (component3.StateVariableInterfaces != null)
                    {
                        foreach (IStateVariable variable3 in component3.StateVariableInterfaces)
                        {
                            StateVariable variable4 = subComponent.GetStateVariable(variable3.Name);
                            if (variable3.InitialValueString != null)
                            {
                                variable4.SetInitalValueFromString(variable3.InitialValueString);
                            }
                            variable4.LogThis = variable3.Logging;
                        }
                    }
                    if (component3.PortInterfaces != null)
                    {
                        foreach (IPort port in component3.PortInterfaces)
                        {
                            Port port3 = subComponent.GetPort(port.Name);
                            port3.LogThis = port.Logging;
                        }
                    }
                }
            }
            return c;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private Plant AddConnections(Plant c, List<IConnection> newPlantsConnections)
        {
            Connection connection = null;
            foreach (IConnection connection2 in newPlantsConnections)
            {
                // Reset for each connection so the first port of this connection creates a new
                // one.
                connection = null;
                int num = 0;
                // Ports and Components are read in parallel: num pairs each port name with the
                // component name at the same position.
                foreach (string portName in connection2.Ports)
                {
                    Component component = c.GetComponent(connection2.Components[num]);
                    Port port = component.GetPort(portName);
                    if (connection == null)
                    {
                        // The first port creates the connection; every later port joins it.
                        connection = port.MakeConnection();
                    }
                    else
                    {
                        port.SetConnection(connection);
                        // The name grows with each joined port. For ports on A, B and C, it ends
                        // as A's connection name, then separator plus B.FullName, then separator
                        // plus C.FullName.
                        string str = connection.Name + HiddenStringTable.Get(0x115A) + port.FullName;
                        connection.name = str;
                    }
                    // The checked addition throws an OverflowException rather than wrapping.
                    num = checked(num + 1);
                }
                // The initial value is applied only after all ports have joined.
                if (connection2.InitialValue != null)
                {
                    connection.SetInitalValueFromString(connection2.InitialValue);
                }
                c.AddConnection(connection);
            }
            return c;
        }
    }
}
