namespace QuareTix.Database.Interfaces
{
    /// <summary>
    /// Error codes handed to COM callers as the HRESULT of a COMException; they continue the
    /// numbered codes 513-517 and 521 used elsewhere in this library.
    /// </summary>
    public enum ExceptionTypeEnum
    {
        FileFormat = 518,
        FileDirectoryNotExist = 519,
        FileFormatOfComponent = 520,
        FileNotExist = 517
    }
}
