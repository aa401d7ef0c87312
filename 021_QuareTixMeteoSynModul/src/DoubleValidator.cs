/*
 * Wraps one double with a field name and offers chainable range checks, each returning the same
 * validator. A failed check calls SetFailure with a message that starts with the field name.
 */
namespace QuareTix.MeteoSynModul
{
    public class DoubleValidator : BaseValidator
    {
        public DoubleValidator(double value, string fieldName)
            : base(fieldName)
        {
            Value = value;
        }

        /// <summary>
        /// The constructor fills this from a non-null double, so HasValue is true; a lifted
        /// comparison with null would be false anyway.
        /// </summary>
        public double? Value { get; private set; }

        public DoubleValidator IsNotGreaterThan(double greatherThanValue)
        {
            if (Value > greatherThanValue && Value.HasValue)
                SetFailure($"{FieldName} Value is to big");

            return this;
        }

        public DoubleValidator IsNotLessThan(double lessThanValue)
        {
            if (Value < lessThanValue && Value.HasValue)
                SetFailure($"{FieldName} Value is to small");

            return this;
        }

        /// <summary>
        /// Checks both bounds in one call and compares strictly: with bounds -90 and 90, a value of
        /// 95 fails the upper test and 90 passes.
        /// </summary>
        public DoubleValidator IsNotMinMaxValue(double minThanValue, double greatherThanValue)
        {
            if (Value > greatherThanValue && Value.HasValue)
                SetFailure($"{FieldName} Value is to big");
            if (Value < minThanValue && Value.HasValue)
                SetFailure($"{FieldName} Value is to small");
            return this;
        }
    }
}
