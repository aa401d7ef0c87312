/*
 * Reads a consumption profile from XML. ReadProfile validates the document, takes the first node
 * matching a looked-up path under the root element, and hands that node's matching child nodes to
 * ReadValues, which turns the first child's semicolon-separated text into an array of scaled
 * doubles.
 */
using QuareTix.PV.Main.Consumption;
using System.Xml;
using QuareTix.Common;

namespace ConsumptionProfiles;

using System.Runtime.CompilerServices;

internal class ConsumptionXmlProfileReader{
    private const string TotalConsumptionNodeName="Gesamtverbrauch";
    private const string PowerNodeName="Leistung";
    [MethodImpl(MethodImplOptions.NoInlining)]
    public double[] ReadProfile(XmlDocument document) {
        XMLValidator.validateXmlDoc(document);
        XmlNode profileNode=document.DocumentElement.SelectNodes(HiddenStrings.HiddenStringTable.Get(
            51714))[0];
        return this.ReadValues(profileNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(
            51748)));
    }
    [MethodImpl(MethodImplOptions.NoInlining)]
    private double[] ReadValues(XmlNodeList nodes) {
        foreach (XmlNode node in nodes) {
            string[] parts=node.InnerText.Split(
                ';');
            double[] values=new double[parts.Length];
            for (int i=0;i<parts.Length;i++) {
                // Each value is multiplied by 1000, so a part that converts to 2.5 is stored as
                // 2500.0.
                values[i]=AlsavexExtensionMethods.ToDouble(parts[i])*1000.0; }
            // Returning inside the loop means only the first node is parsed.
            return values;
        }
        // Reached only when the node list is empty.
        return null;
    }
    [MethodImpl(MethodImplOptions.NoInlining)]
    public ConsumptionXmlProfileReader() {
        ObfuscatorRuntime.StartupHook.Initialize();
    }
}
