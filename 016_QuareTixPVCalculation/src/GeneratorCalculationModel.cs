/*
 * Declares a model class with no members, used by GeneratorVerification's constructor.
 */
namespace QuareTix.PV.Calculation
{
	public class GeneratorCalculationModel
	{
	}
}
