/*
 * Holds a plant as a list of components and a list of connections, which
 * SimulationManager.LoadSystem hands to the framework. The AddConnection overloads fill each
 * connection's Components and Ports in step, so the component at index i goes with the port at
 * index i. Dispose empties and drops both lists, so a plant is only usable before it.
 */
namespace QuareTix.PV.Calculation.Simulation
{
    using QuareTix.Simulation;
    using QuareTix.Simulation.ObjectInterface;

    using System;
    using System.Collections.Generic;

    using QuareTix.Common;

    public class Plant :
        IPlant,
        IDisposable
    {
        public List<IComponent> ComponentInterfaces { get; set; }

        public List<IConnection> ConnectionInterfaces { get; set; }

        #region Constructor

        public Plant()
        {
            ComponentInterfaces = new List<IComponent>();

            ConnectionInterfaces = new List<IConnection>();

        } 
        #endregion
        
        #region Methods

        public Connection AddConnection(string C1, string P1)
        {
            Connection conn = new Simulation.Connection();
            conn.Components.Add(C1);
            conn.Ports.Add(P1);
            ConnectionInterfaces.Add(conn);
            return conn;
        }

        public Connection AddConnection(string C1, string C2, string P1, string P2)
        {
            Connection conn = new Connection();
            conn.Components.Add(C1);
            conn.Components.Add(C2);
            conn.Ports.Add(P1);
            conn.Ports.Add(P2);
            ConnectionInterfaces.Add(conn);
            return conn;
        }

        /// <summary>
        /// Goes through the four-argument overload, so the connection is already in
        /// ConnectionInterfaces when InitialValue is set.
        /// </summary>
        public Connection AddConnection(string C1, string C2, string P1, string P2, string initialValue)
        {
            Connection conn = AddConnection(C1, C2, P1, P2);
            conn.InitialValue = initialValue;
            return conn;
        }

        /// <summary>
        /// Each array gives the component at [0] and the port at [1]; an array shorter than two
        /// throws before the connection is added, and an empty list adds one with no partners.
        /// </summary>
        public void AddConnection(List<string[]> connectionPartners)
        {
            Connection conn = new Connection();
            foreach (string[] s in connectionPartners)
            {
                conn.Components.Add(s[0]);
                conn.Ports.Add(s[1]);
            }

            ConnectionInterfaces.Add(conn);
        }

        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            this.ComponentInterfaces.Clear();
            this.ComponentInterfaces = null;

            this.ConnectionInterfaces.Clear();
            this.ConnectionInterfaces = null;
        }


        #endregion
    }
}
