namespace QuareTix.PV.ViewModels
{
    /// <summary>
    /// A pair of values, e.g. one point of a curve or a field name with its unit.
    /// </summary>
    public class TupelViewModel<T1, T2>
    {
        public T1 Value1 { get; set; }
        public T2 Value2 { get; set; }
    }
}
