/*
 * Holds a plant's uniquely named components and the connections between their ports. It exposes
 * them as object-interface views and extracts logged results. Connections are described by
 * scanning every component's merged Ports for ports that refer to the same connection, so the
 * components must be initialised first. Result methods walk components in insertion order and
 * collect logged state variables before logged ports. Component lookup by name goes through a
 * dictionary built on the first call.
 */
using System.Collections.Generic;
using QuareTix.Simulation.ObjectInterface;

namespace QuareTix.Simulation
{
  public class Plant : IPlant
  {
    private SimulationInfo info;
    private List<string> names;
    private List<Component> m_components;
    private List<Connection> m_connections;
    
    /// <summary>
    /// Built by GetComponent on its first call; components added afterwards are missing unless the
    /// field is set back to null.
    /// </summary>
    public Dictionary<string, Component> connectionComponents;

    /// <summary>
    /// Set only through LogComponents and null until then.
    /// </summary>
    private List<Component> m_logComponents;

    internal Plant(SimulationInfo info)
    {
      this.info = info;
      names = new List<string>();
      m_components = new List<Component>();
      m_connections = new List<Connection>();
    }

    public SimulationInfo Info
    {
      get { return info; }
    }

    public List<Component> Components
    {
      get { return m_components; }
    }

    public List<Component> LogComponents
    {
      get { return m_logComponents; }
      set { m_logComponents = value; }
    }

    /// <summary>
    /// Names are checked before anything is stored, so a duplicate throws and leaves the plant
    /// unchanged.
    /// </summary>
    internal void AddComponent(Component c)
    {
      if (names.Contains(c.Name)) throw new SimulationFrameworkException("the names of components must be unique in a plant, but " + c.Name);
      names.Add(c.Name);
      m_components.Add(c);
    }

    public List<IComponent> ComponentInterfaces
    {
      get
      {
        List<IComponent> components = new List<IComponent>();
        foreach (Component c in m_components)
        {
          components.Add(c);
        }
        return components;
      }
    }

    internal List<Connection> Connections
    {
      get { return m_connections; }
    }

    internal void AddConnection(Connection c)
    {
      m_connections.Add(c);
    }

    /// <summary>
    /// For each connection, every port of every component is compared against it. Component and
    /// port names are appended in component and port order, and InitialValue is left unset. Any
    /// exception is rethrown with the last matched port name, which is still empty if none matched
    /// yet.
    /// </summary>
    public List<IConnection> ConnectionInterfaces
    {
      get
      {
        string port = "";
        List<IConnection> connections = new List<IConnection>();
        try
        {
          foreach (Connection c in m_connections)
          {
            ConnectionInfo outC = new ConnectionInfo();
            foreach (Component d in Components)
            {
              foreach (Port p in d.Ports)
              {
                if (p.Connection == c)
                {
                  port = p.Name;
                  outC.Components.Add(d.Name);
                  outC.Ports.Add(p.Name);
                }
              }
            }
            connections.Add(outC);
          }
        }
        catch (System.Exception)
        {
          throw new SimulationFrameworkException("Exception during connecting components: port " + port);
        }

        return connections;
      }
    }

    /// <summary>
    /// An unknown name makes the dictionary indexer throw KeyNotFoundException, which
    /// ReturnResultsAsArray catches.
    /// </summary>
    internal Component GetComponent(string name)
    {
      if (connectionComponents == null)
      {
        connectionComponents = new Dictionary<string, Component>();
        foreach (Component c in Components)
        {
          if (!connectionComponents.ContainsKey(c.Name))
          {
            connectionComponents.Add(c.Name, c);
          }
        }
      }
      return connectionComponents[name];
    }

    /// <summary>
    /// Adds one array per logged item, in component order, with state variables before ports within
    /// each component.
    /// </summary>
    public List<object[]> ReturnResultsAsArrayList()
    {
      List<object[]> objectList = new List<object[]>();
      
      foreach (Component c in Components)
      {
        foreach (StateVariable s in c.StateVariables)
        {
          if (s.LogThis)
          {
            objectList.Add(s.ReturnDataAsArray());
          }
        }

        foreach (Port p in c.Ports)
        {
          if (p.LogThis)
          {
            objectList.Add(p.ReturnDataAsArray());
          }
        }
      }
      return objectList;
    }

    /// <summary>
    /// Same order as ReturnResultsAsArrayList, but each array comes from
    /// ReturnDataAndAggregationAsArray.
    /// </summary>
    public List<object[]> ReturnResultsAsArrayListWithSumHeader()
    {
      List<object[]> objectList = new List<object[]>();

      foreach (Component c in Components)
      {
        foreach (StateVariable s in c.StateVariables)
        {
          if (s.LogThis)
          {
            objectList.Add(s.ReturnDataAndAggregationAsArray());
          }
        }

        foreach (Port p in c.Ports)
        {
          if (p.LogThis)
          {
            objectList.Add(p.ReturnDataAndAggregationAsArray());
          }
        }
      }
      return objectList;
    }

    /// <summary>
    /// The lookup tries a state variable first and only then a port, so a shared name always
    /// returns the state variable. A found item with an empty result throws rather than returning,
    /// and unitName is set only on the paths that return.
    /// </summary>
    public object[] ReturnResultsAsArray(string componentName, string resultName, out string unitName)
    {
      object[] objectList = new object[0];
      Component c = null;
      try
      {
        c = GetComponent(componentName);
      }
      catch (KeyNotFoundException)
      {
      }
      if (c == null)
      {
        throw new SimulationFrameworkException("No result found with specified component name '" + componentName +
          "'.");
      }

      StateVariable s = c.TryToGetStateVariable(resultName);
      if (s != null)
      {
        unitName = s.Context.Unit;
        objectList = s.ReturnDataAsArray();
        if (objectList.Length > 0)
          return objectList;
        else
          throw new SimulationFrameworkException("No result found with specified component name '" + componentName +
                                                 "' and result name '" + resultName + "'.");
      }

      Port p = c.TryToGetPort(resultName);
      if (p != null)
      {
        unitName = p.Context.Unit;
        objectList = p.ReturnDataAsArray();
        if (objectList.Length > 0)
          return objectList;
        else
          throw new SimulationFrameworkException("No result found with specified component name '" + componentName +
                                                 "' and result name '" + resultName + "'.");
      }
      throw new SimulationFrameworkException("No result found with specified component name '" + componentName +
                                             "' and result name '" + resultName + "'. Please ensure the specified result was enabgled for logging.");

    }

    /// <summary>
    /// Plain holder that ConnectionInterfaces fills with the component and port names attached to
    /// one connection.
    /// </summary>
    private class ConnectionInfo : IConnection
    {
      private string m_initialValue;
      private List<string> m_components;
      private List<string> m_ports;

      internal ConnectionInfo()
      {
        Components = new List<string>();
        Ports = new List<string>();
      }

      public string InitialValue
      {
        get { return m_initialValue; }
        set { m_initialValue = value; }
      }

      public List<string> Components
      {
        get { return m_components; }
        set { m_components = value; }
      }

      public List<string> Ports
      {
        get { return m_ports; }
        set { m_ports = value; }
      }
    }

  }
}
