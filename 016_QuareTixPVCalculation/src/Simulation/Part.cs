/*
 * Describes a sub-part of a component: a name, a type, and parameter, port and state variable
 * lists that the Add methods fill from string pairs. Component.AddPart creates and attaches it,
 * and LoadSystem later replaces Type when the label is in the manager's name table.
 */
namespace QuareTix.PV.Calculation.Simulation
{
    using System.Collections.Generic;

    using QuareTix.Simulation.ObjectInterface;

    public class Part : ISubComponent
    {
        public string Name { get; set; }

        public string Type { get; set; }

        public List<IParameter> ParameterInterfaces { get; set; }

        public List<IPort> PortInterfaces { get; set; }

        public List<IStateVariable> StateVariableInterfaces { get; set; }

        /// <summary>
        /// This constructor creates the parameter, state variable and port lists.
        /// </summary>
        public Part()
        {
            this.ParameterInterfaces = new List<IParameter>();
            this.StateVariableInterfaces = new List<IStateVariable>();
            this.PortInterfaces = new List<IPort>();
        }

        /// <summary>
        /// Both constructors create the PortInterfaces list.
        /// </summary>
        public Part(string Name, string Type)
        {
            this.Name = Name;
            this.Type = Type;

            this.ParameterInterfaces = new List<IParameter>();
            this.StateVariableInterfaces = new List<IStateVariable>();
            this.PortInterfaces = new List<IPort>();
        }
        /// <summary>
        /// Stores the value text unchanged; nothing here checks for duplicate names, so adding the
        /// same name twice gives two entries.
        /// </summary>
        public void AddParameter(string ParamName, string ParamValue)
        {
            Parameter parameter = new Simulation.Parameter(ParamName, ParamValue);
            ParameterInterfaces.Add(parameter);
        }

        /// <summary>
        /// Only Name and the initial value text are set; Logging stays false until someone sets it.
        /// </summary>
        public void AddStateVariable(string name, string initialParamValue)
        {
            StateVariable state = new StateVariable(name, initialParamValue);
            this.StateVariableInterfaces.Add(state);
        }
    }
}
