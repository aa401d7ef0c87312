namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// Result of the checks of one field; valid until a check fails, the messages of all failed checks collected.
    /// </summary>
    public abstract class BaseValidator : IValidatorResult
    {
        protected BaseValidator(string fieldName)
        {
            FieldName = fieldName;
            IsValid = true;
            ValidationMessage = string.Empty;
        }

        public string FieldName { get; private set; }

        public bool IsValid { get; private set; }

        public string ValidationMessage { get; private set; }

        protected void SetFailure(string message)
        {
            IsValid = false;
            ValidationMessage = ValidationMessage.Length == 0 ? message : ValidationMessage + "\n" + message;
        }
    }
}
