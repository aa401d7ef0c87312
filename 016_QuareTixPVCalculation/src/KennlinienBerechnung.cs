/*
 * Writes one temperature into the plant XML's temperature parameter, simulates that plant and
 * returns the voltage series of its first PV generator. BerechneKennlinie finds the parameter
 * element through SearchTempNode and then hands the edited document to the simulation framework.
 * XelementFromString is a separate lookup that the other methods do not call.
 */
using System;
using System.Linq;
using System.Text;
using System.Data;
using System.Runtime.CompilerServices;
using System.Data.Entity;
using System.Xml;
using System.Xml.Linq;
using QuareTix.Simulation;
using System.Reflection;
using AutoMapper;
using QuareTix.PV.ViewModels;
using FluentValidation.Results;
using QuareTix.Common;
using QuareTix.PV.Calculation.Simulation;

namespace QuareTix.PV.Calculation
{
    public class KennlinienBerechnung
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public double[] BerechneKennlinie(XmlDocument plantXmlDocument, double temperatur)
        {
            // Switches the shared exception policy to Silent before the simulation runs, and this
            // method never sets it back.
            ExceptionHandling.CurrentPolicy = ExceptionPolicy.Silent;

            XmlNodeList nodes = plantXmlDocument.GetElementsByTagName(SimDict.Parameter);
            XmlNode tempNode = SearchTempNode(SimDict.pn_Temperatur, nodes);

            StringBuilder sb = new StringBuilder();

            // Builds 21 identical semicolon-separated values in Kelvin, for example 25 °C gives
            // twenty "298.15;" entries followed by a final "298.15".
            for (int i = 0; i < 20; i++)
            {
                sb.Append((temperatur + 273.15).ToInvString() + ";");
            }
            sb.Append((temperatur + 273.15).ToInvString());
            // Overwrites the node inside the caller's document, so the passed XmlDocument stays
            // modified after the call.
            tempNode.InnerText = sb.ToString();

                SimulationFrameworkManager simFramework = new SimulationFrameworkManager();

                // The simulation file path is the executing assembly's full path with "_sim.sim"
                // appended.
                simFramework.FilePath = Assembly.GetExecutingAssembly().Location + "_sim.sim";
                // Load Electrical System
                simFramework.LoadSystem(plantXmlDocument);

                // Start Simulation
                simFramework.StartSimulation();

                // Read Simulation-Data
                double[] spannung;
                string einheit;
                // The unit string is read but not used, and only the U values are returned.
                simFramework.ReturnResult<double>(SimDict.PVGenerator[0], SimDict.U, out spannung, out einheit);

                return spannung;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private XmlNode SearchTempNode(string parName, XmlNodeList cosmetics)
        {
            // The first parameter whose ID attribute text matches wins, and if none matches an
            // InvalidOperationException is thrown.
            foreach (XmlNode parNode in cosmetics)
            {
               if (parNode.Attributes.GetNamedItem(SimDict.ID).InnerText == parName) return parNode;
            }
            throw new InvalidOperationException("Parameter '" + parName + "' was not found.");
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public XElement XelementFromString(XElement xe, string searchString)
        {
            // Searches direct children only, matching any attribute whose value equals
            // searchString exactly, and yields null when nothing matches.
            var results =
                from e in xe.Elements()
                where e.Attributes().FirstOrDefault(a => a.Value.Equals(searchString)) != null
                select e;
            return results.Select(e => e).FirstOrDefault();
        }
    }
}
