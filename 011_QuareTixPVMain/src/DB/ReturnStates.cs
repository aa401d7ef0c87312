namespace QuareTix.PV.Main.DB
{
    /// <summary>
    /// Result of an edit dialog as IDbViewLoader.EditDbItem returns it (the dialog's
    /// DialogResult as int).
    /// </summary>
    public enum ReturnStates
    {
        None = 0,
        Ok = 1,
        Cancel = 2
    }
}
