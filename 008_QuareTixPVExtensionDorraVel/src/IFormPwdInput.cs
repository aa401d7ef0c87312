namespace QuareTix.PV.Extension.DorraVel
{
    /// <summary>
    /// The login dialog as the menu extension uses it: the user name entered.
    /// </summary>
    public interface IFormPwdInput
    {
        string Id { get; set; }
    }
}
