using System;
using System.Collections.Generic;

namespace QuareTix.PV.Calculation
{
    /// <summary>
    /// Display names of the generator fuels by fuel ID (Fuels.ID); fuels not listed keep no name.
    /// </summary>
    public class FuelNames : Dictionary<Guid, string>
    {
        public FuelNames()
        {
            Add(new Guid("E75DB48B-82EE-471D-B458-775728045B52"), "Diesel");
        }
    }
}
