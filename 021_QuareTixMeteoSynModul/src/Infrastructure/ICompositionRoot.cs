/*
 * Contract with an Initialize step and a generic Resolve for a requested type.
 */
namespace QuareTix.MeteoSynModul.Infrastructure
{
    public interface ICompositionRoot
    {
        void Initialize();

        T Resolve<T>();
    }
}
