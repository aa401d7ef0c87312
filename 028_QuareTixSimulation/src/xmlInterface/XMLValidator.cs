using System.Xml;

namespace QuareTix.Simulation.xmlInterface
{
    /// <summary>
    /// Checks a plant document before XMLConverter reads it. No schema ships with the framework,
    /// so only the presence of a root element is checked.
    /// </summary>
    internal static class XMLValidator
    {
        internal static void Validate(XmlDocument document)
        {
            if (document == null || document.DocumentElement == null)
            {
                throw new SimulationFrameworkException("The plant document has no root element.");
            }
        }
    }
}
