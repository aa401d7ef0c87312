/*
 * Follows the same chaining pattern as the double validator, for int values, and adds an
 * exact-equality check.
 */
namespace QuareTix.MeteoSynModul
{
	public class IntValidator : BaseValidator
	{
	    public IntValidator(int value, string fieldName)
            : base(fieldName)
		{
			Value = value;
		}
		
		public int? Value { get; private set; }

		public IntValidator IsEqual(int equalValue)
		{
			// Fails whenever Value differs from the expected value; 3 against 4 records "Count is
			// wrong" after the field name.
			if (Value != equalValue || Value == null)
			    SetFailure($"{FieldName} Count is wrong");

		    return this;
		}

		public IntValidator IsNotGreaterThan(int greatherThanValue)
		{
			// The comparison is strict, so a value equal to the bound passes.
			if (Value > greatherThanValue && Value != null)
			    SetFailure($"{FieldName} Value is to big");
		    return this;
		}

		public IntValidator IsNotLessThan(int lessThanValue)
		{
			if (Value < lessThanValue && Value != null)
			    SetFailure($"{FieldName} Value is to small");
            return this;
		}
    }
}
