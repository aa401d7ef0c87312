/*
 * Describes one simulation component as plain data: a name, a type/library pair, and four lists
 * for its parameters, state variables, ports and sub-parts. Callers fill it through the Add
 * methods, which wrap string pairs in Parameter, StateVariable and Part objects. A filled
 * component goes into a Plant, and SimulationManager.LoadSystem later rewrites its Type and
 * Library in place.
 */
namespace QuareTix.PV.Calculation.Simulation
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Xml.Serialization;
    using QuareTix.Simulation;
    using QuareTix.Simulation.ObjectInterface;

    public class Component : QuareTix.Simulation.ObjectInterface.IComponent
    {
        #region Attributes

        public string Name { get; set; }

        public string Type { get; set; }

        public string Library { get; set; }


        public List<IParameter> ParameterInterfaces { get; set; }
        public List<IStateVariable> StateVariableInterfaces { get; set; }
        public List<IPort> PortInterfaces { get; set; }
        public List<ISubComponent> PartInterfaces { get; set; }

        #endregion

        #region Constructor
        /// <summary>
        /// Leaves Name, Type and Library null but creates all four lists, so the Add methods and
        /// list reads work at once.
        /// </summary>
        public Component()
        {
            this.ParameterInterfaces = new List<IParameter>();
            this.StateVariableInterfaces = new List<IStateVariable>();
            this.PortInterfaces = new List<IPort>();
            this.PartInterfaces = new List<ISubComponent>();
        }

        public Component(string name, string type, string library)
        {
            Name = name;
            Type = type;
            Library = library;

            this.ParameterInterfaces = new List<IParameter>();
            this.StateVariableInterfaces = new List<IStateVariable>();
            this.PortInterfaces = new List<IPort>();
            this.PartInterfaces = new List<ISubComponent>();

        }
        #endregion

        #region Methods

        public void AddParameter(string paramName, string paramValue)
        {
            Parameter parameter = new Simulation.Parameter(paramName, paramValue);
            ParameterInterfaces.Add(parameter);
        }

        /// <summary>
        /// Returns the new part so the caller can go on filling its parameters and state variables
        /// after it is attached.
        /// </summary>
        public Part AddPart(string partName, string partType)
        {
            Part part = new Part(partName, partType);
            PartInterfaces.Add(part);
            return part;
        }


        public void AddStateVariable(string name, string initialValue)
        {
            StateVariable state = new StateVariable(name, initialValue);
            this.StateVariableInterfaces.Add(state);
        }
        #endregion
    }
}
