/*
 * Pairs an error message with its ErrorType, set at construction and changeable afterwards.
 */
namespace QuareTix.PV.Contracts
{
    public class Error
    {
        public Error(string aErrorText, ErrorType aTyp)
        {
            ErrorText = aErrorText;
            Typ = aTyp;
        }

        public string ErrorText { get; set; }

        public ErrorType Typ { get; set; }
    }
}
