/*
 * Wraps a text in an error of type SimulationForbidden, the type that keeps a simulation from
 * running.
 */
using QuareTix.PV.Contracts;

namespace QuareTix.PV.Main.ErrorHandling
{
   public static class ErrorGen
    {
        public static Contracts.Error SimulationError(string text)
        {
            return new Contracts.Error(text, ErrorType.SimulationForbidden);
        }
    }
}
