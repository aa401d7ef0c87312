/*
 * Defines a delegate that maps one object input to an object result.
 */
namespace QuareTix.PV.Main.Project
{
	public delegate object BackgroundProcess(object input);
}
