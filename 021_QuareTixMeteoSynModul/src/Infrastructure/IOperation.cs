/*
 * Step that transforms data of type T and reports failure through Error.
 */
namespace QuareTix.MeteoSynModul.Infrastructure
{
    public interface IOperation<T>
    {
        T Execute(T climateData);

        bool Error { get; }
    }
}
