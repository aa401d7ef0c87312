/*
 * Result of validating one field: its name, validity and message.
 */
namespace QuareTix.MeteoSynModul
{
	public interface IValidatorResult
	{
		string FieldName { get; }
		bool IsValid { get; }
		string ValidationMessage { get; }
	}
}
