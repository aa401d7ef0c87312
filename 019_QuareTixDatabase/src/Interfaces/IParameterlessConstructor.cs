namespace QuareTix.Database.Interfaces
{
    /// <summary>
    /// Marks a COM-visible class that a client creates with its public parameterless constructor.
    /// </summary>
    public interface IParameterlessConstructor<T>
    {
    }
}
