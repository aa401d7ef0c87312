using System;

namespace QuareTix.PV.ViewModels
{
    /// <summary>
    /// One band of a production tariff: from Key over Range, paying Value.
    /// </summary>
    public class ProductionTariffRangeValues
    {
        public Guid Id { get; set; }
        public double Range { get; set; }
        public double Key { get; set; }
        public double Value { get; set; }
    }
}
