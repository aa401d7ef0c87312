using System.Collections.Generic;

namespace QuareTix.Simulation
{
    /// <summary>
    /// Collects the logged values of one column of the results, in log order.
    /// </summary>
    public class DataLogger<T>
    {
        private readonly List<T> data;

        public DataLogger(int capacity)
        {
            data = new List<T>(capacity);
        }

        public void Log(T value)
        {
            data.Add(value);
        }

        public List<T> Data
        {
            get { return data; }
        }
    }
}
