/*
 * Exposes one shared context whose empty constructor sets none of the inherited fields. It is
 * reachable only through Instance.
 */
namespace QuareTix.Simulation
{
    public class UnspecificContext : ContextType
    {
        private static readonly UnspecificContext instance = new UnspecificContext();

        private UnspecificContext()
        {
        }

        public static UnspecificContext Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
