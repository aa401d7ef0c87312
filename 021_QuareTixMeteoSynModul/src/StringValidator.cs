/*
 * Wraps one string with a field name and offers chainable checks, each returning the same
 * validator and calling SetFailure when the check misses.
 */
namespace QuareTix.MeteoSynModul
{
    public class StringValidator : BaseValidator
    {
        public StringValidator(string value, string fieldName)
            : base(fieldName)
        {
            Value = value;
        }

        public string Value { get; private set; }

        /// <summary>
        /// Value must not be null here, since Length is read without a check; IsNotShorterThan has
        /// the same precondition.
        /// </summary>
        public StringValidator HasLength(int length)
        {
            if (Value.Length != length)
                SetFailure($"{FieldName} is not properly set");
            return this;
        }

        public StringValidator IsNotEmptyOrNull()
        {
            if (string.IsNullOrEmpty(Value))
                SetFailure($"{FieldName} is not set");

            return this;
        }

        public StringValidator IsNotEqual(string test)
        {
            // Uses string value equality, and two nulls count as equal.
            if (Value == test)
                SetFailure($"{FieldName} is equal");
            return this;
        }

        public StringValidator IsNotLongerThan(int maxLength)
        {
            // A null value passes this check, so pair it with IsNotEmptyOrNull when the field is
            // required.
            if (Value != null && Value.Length > maxLength)
                SetFailure($"{FieldName} is to long");
            return this;
        }

        public StringValidator IsNotShorterThan(int minLength)
        {
            if (Value.Length < minLength)
                SetFailure($"{FieldName} is to short");
            return this;
        }
    }
}
