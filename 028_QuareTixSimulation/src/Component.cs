/*
 * Abstract base for simulation components. It merges the parameters, state variables and ports
 * declared on the component itself with those of its subcomponents, and offers name lookup over
 * them. It also builds log lines and takes numbered snapshots of state so a step can be rolled
 * back. Initialise must run before Logging, HasLogValues or any snapshot method, because the
 * merged lists m_stateVariables and m_ports stay null until then. Name lookups build their
 * dictionaries on the first call and keep them. RememberState returns a snapshot index that
 * ForgetState(int) and Reset(int) take back.
 */
using System.Collections.Generic;
using QuareTix.Simulation.ObjectInterface;
using System.Text;

namespace QuareTix.Simulation
{
  public abstract class Component : IComponent
  {
    private string m_name;
    protected SimulationInfo info;

    private List<Parameter> m_parameters;

    //for 'get parameter' methods
    private Dictionary<string, Parameter> m_parametersByName;

    private List<StateVariable> m_stateVariablesOfComponent;  //state variables that are directly declared as state variable attribute in the component (and not in subcomponents)

    /// <summary>
    /// Cache filled by TryToGetStateVariable on its first call and never rebuilt afterwards.
    /// </summary>
    private Dictionary<string, StateVariable> m_stateVariablesByName;

    /// <summary>
    /// Own state variables followed by those of each subcomponent in list order; filled by
    /// Initialise and null before it.
    /// </summary>
    private List<StateVariable> m_stateVariables;
    /// <summary>
    /// Subset of m_stateVariables with LogThis set, built by the first Logging call; later LogThis
    /// changes do not alter it.
    /// </summary>
    private List<StateVariable> m_stateVariablesLoggingCache;
    private List<Port> m_portsOfComponent;  //ports that are directly declared as port attribute in the component (and not in subcomponents)
    private Dictionary<string, Port> m_portsByName;
    private List<Port> m_ports;
    private List<Port> m_portsLoggingCache;

    private List<SubComponent> m_subComponents;

    protected List<IIterationPort> iterationPorts;


    /// <summary>
    /// Loop counter that RememberState stores with each snapshot and Reset restores.
    /// </summary>
    protected int loop;
    /// <summary>
    /// Entry i holds the value of loop at snapshot i, so it stays parallel to the snapshot indexes
    /// of the state variables.
    /// </summary>
    private List<int> m_rememberedLoops;

    /// <summary>
    /// Each concrete component implements one time step here; both step sizes are passed by
    /// reference, so the implementation can overwrite the caller's values.
    /// </summary>
    protected internal abstract SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize);

    protected Component(string name, SimulationInfo info)
    {
      this.iterationPorts = new List<IIterationPort>();

      m_name = name;
      this.info = info;
      m_parameters = new List<Parameter>();
      m_stateVariablesOfComponent = new List<StateVariable>();
      m_portsOfComponent = new List<Port>();
      m_subComponents = new List<SubComponent>();
      loop = 0;
      m_rememberedLoops = new List<int>();
    }

    #region access to members

    public SimulationInfo Info
    {
      get { return info; }
    }

    protected internal List<IIterationPort> IterationPorts
    {
      get { return iterationPorts; }
    }

    public string Name
    {
      get { return m_name; }
    }

    public List<Parameter> Parameters
    {
      get { return m_parameters; }
    }

    /// <summary>
    /// The first call builds the name map, keeping the first parameter for a duplicate name.
    /// Parameters added to the list later are not found, and an unknown name throws.
    /// </summary>
    protected internal Parameter GetParameter(string name)
    {
      if (m_parametersByName == null)
      {
        m_parametersByName = new Dictionary<string, Parameter>();
        foreach (Parameter p in m_parameters)
        {
          if (!m_parametersByName.ContainsKey(p.Name))
          {
            m_parametersByName.Add(p.Name, p);
          }
        }
      }

      if (m_parametersByName.ContainsKey(name)) return m_parametersByName[name];
      else throw new SimulationFrameworkException("Could not find parameter '" + name + "' in '" + Name + "'.");
    }

    public List<StateVariable> StateVariablesOfComponent
    {
      get { return m_stateVariablesOfComponent; }
    }

    internal List<StateVariable> StateVariables
    {
      get { return m_stateVariables; }
    }

    protected internal StateVariable GetStateVariable(string name)
    {
      StateVariable sv = TryToGetStateVariable(name);

      if (sv == null) throw new SimulationFrameworkException("Could not find state variable '" + name + "' in '" + Name + "'.");
      else return sv;
    }

    /// <summary>
    /// The map holds own variables under Name and subcomponent variables under both Name and
    /// FullName, and the first entry wins. If the component and a subcomponent both have "T", then
    /// "T" returns the component's own variable, and the subcomponent's one is reachable only
    /// through its FullName. A miss returns null instead of throwing.
    /// </summary>
    protected internal StateVariable TryToGetStateVariable(string name)
    {
      if (m_stateVariablesByName == null)
      {
        m_stateVariablesByName = new Dictionary<string, StateVariable>();
        foreach (StateVariable s in m_stateVariablesOfComponent)
        {
          if (!m_stateVariablesByName.ContainsKey(s.Name))
          {
            m_stateVariablesByName.Add(s.Name, s);
          }
        }

        foreach (SubComponent sc in m_subComponents)
        {
          foreach (StateVariable s in sc.StateVariables)
          {
            if (!m_stateVariablesByName.ContainsKey(s.Name))
            {
              m_stateVariablesByName.Add(s.Name, s);
            }
            if (!m_stateVariablesByName.ContainsKey(s.FullName))
            {
              m_stateVariablesByName.Add(s.FullName, s);
            }
          }
        }
      }

      if (m_stateVariablesByName.ContainsKey(name)) return m_stateVariablesByName[name];
      else return null;
    }

    public List<Port> PortsOfComponent
    {
      get { return m_portsOfComponent; }
    }

    internal List<Port> Ports
    {
      get { return m_ports; }
    }

    /// <summary>
    /// On a miss the port cache is dropped and rebuilt once, so ports added after the first lookup
    /// are still found; a second miss throws. State variable lookup has no such retry.
    /// </summary>
    protected internal Port GetPort(string name)
    {
      Port p = TryToGetPort(name);
      if (p == null)
      {
        m_portsByName = null;
        p = TryToGetPort(name);
        if (p == null)
        {
          throw new SimulationFrameworkException("Could not find port '" + name + "' in '" + Name + "'.");
        }
      }
      return p;
    }

    /// <summary>
    /// Subcomponent ports are keyed only by Name, so one that shares a name with an own port or an
    /// earlier subcomponent port cannot be reached here.
    /// </summary>
    protected internal Port TryToGetPort(string name)
    {
      if (m_portsByName == null)
      {
        m_portsByName = new Dictionary<string, Port>();
        foreach (Port p in m_portsOfComponent)
        {
          if (!m_portsByName.ContainsKey(p.Name))
          {
            m_portsByName.Add(p.Name, p);
          }
        }

        foreach (SubComponent sc in m_subComponents)
        {
          foreach (Port p in sc.Ports)
          {
            if (!m_portsByName.ContainsKey(p.Name))
            {
              m_portsByName.Add(p.Name, p);
            }
          }
        }
      }

      if (m_portsByName.ContainsKey(name)) return m_portsByName[name];
      else return null;
    }

    public List<SubComponent> SubComponents
    {
      get { return m_subComponents; }
    }

    #endregion

    #region methods for internal use

    /// <summary>
    /// Needs Initialise first. The output joins each logged item's Log() text with "; " after every
    /// item, state variables before ports, so values a and b give "a; b; ".
    /// </summary>
    protected internal string Logging()
    {
      if (m_stateVariablesLoggingCache == null)
      {
        m_stateVariablesLoggingCache = new List<StateVariable>();
        foreach (StateVariable s in m_stateVariables)
        {
          if (s.LogThis) m_stateVariablesLoggingCache.Add(s);
        }
      }

      if (m_portsLoggingCache == null)
      {
        m_portsLoggingCache = new List<Port>();
        foreach (Port p in m_ports)
        {
          if (p.LogThis) m_portsLoggingCache.Add(p);
        }
      }

      StringBuilder tmp = new System.Text.StringBuilder();
      foreach (StateVariable s in m_stateVariablesLoggingCache)
      {
        tmp.Append(s.Log() + "; ");
      }

      foreach (Port p in m_portsLoggingCache)
      {
        tmp.Append(p.Log() + "; ");
      }

      return tmp.ToString();
    }

    /// <summary>
    /// Reads the live LogThis flags rather than the logging caches, so it can disagree with Logging
    /// once flags change after the first Logging call.
    /// </summary>
    protected internal bool HasLogValues()
    {
      foreach (StateVariable s in m_stateVariables)
      {
        if (s.LogThis) return true;
      }

      foreach (Port p in m_ports)
      {
        if (p.LogThis) return true;
      }

      return false;
    }

    /// <summary>
    /// Rebuilds both merged lists on every call. With LogAllFields set, each item is flagged for
    /// logging before its own Initialise runs.
    /// </summary>
    protected internal virtual void Initialise()
    {
      m_stateVariables = new List<StateVariable>();
      m_stateVariables.AddRange(m_stateVariablesOfComponent);
      foreach (SubComponent c in m_subComponents)
      {
        m_stateVariables.AddRange(c.StateVariables);
      }
      foreach (StateVariable s in m_stateVariables)
      {
        if (info.LogAllFields)
        {
          s.LogThis = true;
        }
        s.Initialise();
      }


      m_ports = new List<Port>();
      m_ports.AddRange(m_portsOfComponent);
      foreach (SubComponent c in m_subComponents)
      {
        m_ports.AddRange(c.Ports);
      }
      foreach (Port p in m_ports)
      {
        if (info.LogAllFields)
        {
          p.LogThis = true;
        }
        p.Initialise();
      }
    }

    /// <summary>
    /// Returns the index of the new snapshot: after InitStates there is one entry, so the next call
    /// returns 1.
    /// </summary>
    internal int RememberState()
    {
      foreach (StateVariable s in m_stateVariables)
      {
        s.RememberValue();
      }

      m_rememberedLoops.Add(loop);
      return m_rememberedLoops.Count - 1;
    }

    internal void ForgetState()
    {
      foreach (StateVariable s in m_stateVariables)
      {
        s.ForgetValue();
      }

      m_rememberedLoops.Clear();
    }

    /// <summary>
    /// Leaves exactly one snapshot, index 0, holding the current values and loop.
    /// </summary>
    internal void InitStates()
    {
      foreach (StateVariable s in m_stateVariables)
      {
        s.ForgetValue();
        s.RememberValue();
      }

      m_rememberedLoops.Clear();
      m_rememberedLoops.Add(loop);
    }

    /// <summary>
    /// Removing an entry shifts later entries of m_rememberedLoops down by one, so an index held
    /// for a later snapshot then points one place too high.
    /// </summary>
    internal void ForgetState(int index)
    {
      foreach (StateVariable s in m_stateVariables)
      {
        s.ForgetValue(index);
      }

      m_rememberedLoops.RemoveAt(index);
    }

    /// <summary>
    /// Restores the values and loop from snapshot index, but keeps that snapshot in
    /// m_rememberedLoops, so the same index can be reset again.
    /// </summary>
    internal void Reset(int index)
    {
      foreach (StateVariable s in m_stateVariables)
      {
        s.Reset(index);
      }

      loop = m_rememberedLoops[index];
    }
    #endregion

    #region Join Interface
    /// <summary>
    /// Both values come from the runtime type, so they name the concrete subclass and not
    /// Component.
    /// </summary>
    public string Library
    {
      get { return this.GetType().Namespace; }
    }

    public string Type
    {
      get { return this.GetType().Name; }
    }

    /// <summary>
    /// Each call builds a new list holding the same parameter objects.
    /// </summary>
    public List<IParameter> ParameterInterfaces
    {
      get
      {
        List<IParameter> list = new List<IParameter>();
        foreach (Parameter p in m_parameters)
        {
          list.Add(p);
        }
        return list;
      }
    }

    /// <summary>
    /// Holds only the component's own ports; subcomponent ports are reached through PartInterfaces.
    /// </summary>
    public List<IPort> PortInterfaces
    {
      get
      {
        List<IPort> list = new List<IPort>();
        foreach (Port p in m_portsOfComponent)
        {
          list.Add(p);
        }
        return list;
      }
    }

    public List<IStateVariable> StateVariableInterfaces
    {
      get
      {
        List<IStateVariable> list = new List<IStateVariable>();
        foreach (StateVariable sv in m_stateVariablesOfComponent)
        {
          list.Add(sv);
        }
        return list;
      }
    }
    
    public List<ISubComponent> PartInterfaces
    {
      get
      {
        List<ISubComponent> list = new List<ISubComponent>();
        foreach (SubComponent sc in m_subComponents)
        {
          list.Add(sc);
        }
        return list;
      }
    }
    #endregion

  }
}
