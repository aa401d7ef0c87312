/*
 * Base for parts that belong to a parent Component. Each one holds its own parameter,
 * state-variable and port lists, and registers itself with its parent as it is built. Name lookups
 * search these lists and throw SimulationFrameworkException when nothing matches. SetParameters
 * uses those lookups to apply string values taken from interface parameters. The interface
 * properties hand out fresh lists over the same objects, while iteration ports come from the
 * parent.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Simulation.ObjectInterface;

namespace QuareTix.Simulation
{
    public abstract class SubComponent : ISubComponent
    {
        protected Component component;
        protected string name;
        protected List<Parameter> parameters;//self contained needs
        protected List<StateVariable> stateVariables;//results
        protected List<Port> ports;//interface
        /// <summary>
        /// Starts empty and is filled by derived classes; ComponentsInfo attaches a subcomponent
        /// only to components whose runtime type appears here.
        /// </summary>
        public List<Type> TypesOfComponentThatUseThisClass { get; protected set; }

        /// <summary>
        /// Is called when updating list of available components
        /// </summary>
        protected SubComponent(Component parent, string name)
        {
            TypesOfComponentThatUseThisClass = new List<Type>();
            this.component = parent;
            this.name = name;
            this.parameters = new List<Parameter>();
            this.stateVariables = new List<StateVariable>();
            this.ports = new List<Port>();
            // Constructing a subcomponent attaches it to the parent, so parent must not be null;
            // ComponentsInfo relies on this to collect every discovered subcomponent under its
            // placeholder parent.
            parent.SubComponents.Add(this);
        }
        /// <summary>
        /// Name of parent to share instance 
        /// parent has to have unique name
        /// </summary>
        public string ParentName
        {
            // Read from the parent on each call, so a later rename of the parent shows up here.
            get { return component.Name; }
        }
        /// <summary>
        /// for access to values
        /// </summary>
        public List<Parameter> Parameters
        {
            get
            {
                return parameters;
            }
        }

        public List<StateVariable> StateVariables
        {
            get
            {
                return stateVariables;
            }
        }

        public List<Port> Ports
        {
            get
            {
                return ports;
            }
        }

        public List<IIterationPort> IterationPorts
        {
            get
            {
                // Not a list of its own: callers get the parent component's iteration port list
                // itself.
                return component.IterationPorts;
            }
        }

        /// <summary>
        /// For information use complete interconnection
        /// </summary>
        /// <param name="partParameters">list</param>
        public void SetParameters(List<IParameter> partParameters)
        {
            // Each name must match a parameter exactly; an unknown name throws partway through,
            // and values applied before it stay set.
            foreach (IParameter param in partParameters)
            {
                Parameter pWithSelConNeed = GetParameter(param.Name);
                pWithSelConNeed.SetValueFromString(param.ValueString);
            }
        }

        /// <summary>
        /// simple return own functional parameter
        /// if complete interconnection used to load xml
        /// </summary>
        /// <param name="name">parameters name</param>
        /// <returns>functional parameter object</returns>
        protected internal Parameter GetParameter(string name)
        {
            // Linear search by exact name; if names repeat, the first parameter in list order
            // wins.
            foreach (Parameter actualTE in Parameters)
            {
                if (actualTE.Name == name)
                {
                    return actualTE;
                }
            }
            throw new SimulationFrameworkException("Can't find parameter " + name + " in component " + Name);
        }
        /// <summary>
        /// simple return own state variable
        /// if complete interconnection used to load xml
        /// </summary>
        /// <param name="name">parameters name</param>
        /// <returns>functional parameter object</returns>
        protected internal StateVariable GetStateVariable(string name)
        {
            foreach (StateVariable actualTE in stateVariables)
            {
                string actualName = actualTE.Name;
                // Dotted names are compared by their second segment only, e.g. "Bat.SOC" matches
                // "SOC", and "a.b.c" is compared as "b".
                if (actualName.Contains("."))
                {
                    actualName = actualName.Split('.')[1];// needed for matching
                }
                if (actualName == name)
                {
                    return actualTE;
                }
            }
            throw new SimulationFrameworkException("Can't find state variable " + name + " in component " + Name);
        }

        protected internal Port GetPort(string name)
        {
            foreach (Port actualport in ports)
            {
                // Either the short Name or the FullName of a port is accepted as a match.
                if(actualport.Name == name || actualport.FullName == name)
                {
                    return actualport;
                }
            }
            throw new SimulationFrameworkException("Can't find port " + name + " in component " + Name);
        }
        /// <summary>
        /// name of subcomponent
        /// </summary>
        public string Name
        {
            get
            {
                return name;
            }

        }

        /// <summary>
        /// Type name of subcomponent
        /// </summary>
        public string Type
        {
            get
            {
                // Gives the runtime class name, so a derived class reports its own name rather
                // than SubComponent.
                return this.GetType().Name;
            }
        }

        public List<IParameter> ParameterInterfaces
        {
            get 
            {
                // A new list is built on every call; adding to or removing from it leaves the
                // subcomponent's own list unchanged, though the elements are the same objects.
                List<IParameter> outLister = new List<IParameter>();
                foreach (Parameter param in parameters)
                {
                    outLister.Add(param);
                }
                return outLister;
            }
        }
        public List<IStateVariable> StateVariableInterfaces
        {
            get
            {
                List<IStateVariable> outLister = new List<IStateVariable>();
                foreach (StateVariable stVar in stateVariables)
                {
                    outLister.Add(stVar);
                }
                return outLister;
            }
        }
        public List<IPort> PortInterfaces
        {
            get
            {
                List<IPort> outLister = new List<IPort>();
                foreach (Port por in ports)
                {
                    outLister.Add(por);
                }
                return outLister;
            }
        }
    }
}
