namespace QuareTix.Common
{
    /// <summary>Address data of the company that publishes the program (shown in the About dialog).</summary>
    public interface ICompany
    {
        string Company { get; }
        string Address1 { get; }
        string Address2 { get; }
        string Address3 { get; }
        string Phone { get; }
        string Fax { get; }
        string Email { get; }
        string Internet { get; }
    }
}
