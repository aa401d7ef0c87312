    /*
     * Records a connection as two parallel lists, so index i of Components and index i of Ports
     * together name one component-port pair.
     */
    using System.Collections.Generic;
    using QuareTix.Simulation.ObjectInterface;

    namespace QuareTix.PV.Calculation.Simulation
    {
        public class Connection : IConnection
        {
            public string InitialValue { get; set; }
            public List<string> Components { get; set; }
            public List<string> Ports { get; set; }

            #region Constructor

            public Connection()
            {
                this.Components = new List<string>();
                this.Ports = new List<string>();
            }

            #endregion

            #region Methods

            /// <summary>
            /// Appends to both lists in one call, keeping their indexes aligned; duplicate pairs
            /// are not checked and are stored again.
            /// </summary>
            public void AddPort(string component, string port)
            {
                this.Components.Add(component);
                this.Ports.Add(port);
            }

            #endregion
        }
    }
