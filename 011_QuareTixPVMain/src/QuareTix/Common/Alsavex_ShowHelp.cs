/*
 * Defines a help request callback that receives the sender object.
 */
namespace QuareTix.Common
{
	public delegate void Alsavex_ShowHelp(object sender);
}
