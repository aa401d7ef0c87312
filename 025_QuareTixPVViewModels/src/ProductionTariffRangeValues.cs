using System;
using QuareTix.Common;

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
        /// <summary>The rate column of the tariff window: Value.</summary>
        public double PayoutPerKwhValue { get { return Value; } set { Value = value; } }
        /// <summary>The share column (%) of the tariff window: Range, as invariant text.</summary>
        public string UpperValueFormatted { get { return Range.ToInvString(); } set { Range = value.ToDouble(); } }
    }
}
