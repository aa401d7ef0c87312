/*
 * Converts a simulation Plant to and from an XML document and computes a nested MD5 fingerprint of
 * a plant. Reading validates the document, builds a SimulationInfo with its TimeController from
 * the info element, creates every component through ComponentFactory, and wires connections last,
 * because connection entries refer to components by name. Writing emits the time and logging
 * settings, then one element per component with its parameters, state variables, ports and
 * subcomponents, then one element per shared Connection listing its ports. Element and attribute
 * names come from HiddenStringTable lookups, so the reader and writer only round-trip while those
 * entries agree. Numbers and flags use the invariant culture on both sides, so a file reads the
 * same under any locale.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.IO;
using System.Xml;
using System.Security.Cryptography;

using QuareTix.Simulation.ObjectInterface;

namespace QuareTix.Simulation.xmlInterface
{
    /// <summary>
    /// Summary description for XMLConverter.
    /// </summary>
    internal class XMLConverter
    {
        //--------------------------------------------------------------------
        //public functions
        //--------------------------------------------------------------------
        public Plant XML2Plant(XmlDocument xmlSystem)
        {
            //first check if new format or use converter outside this function
            XMLValidator.Validate(xmlSystem);

            //get info element
            SimulationInfo info = ReadInfoData(xmlSystem.DocumentElement.SelectNodes(HiddenStrings.HiddenStringTable.Get(4452))[0]);

            // The Plant is built from the info first, because each component created later
            // receives p.Info through the factory.
            Plant p = new Plant(info);
            XmlNode plantData = xmlSystem.DocumentElement.SelectNodes(HiddenStrings.HiddenStringTable.Get(4476))[0];

            // Components must exist before connections are read: AddConnectionsToPlant finds each
            // port through p.GetComponent by name, so swapping these two calls would make every
            // lookup run against an empty plant.
            AddComponentsToPlant(p, plantData.SelectNodes(HiddenStrings.HiddenStringTable.Get(4490)));
            AddConnectionsToPlant(p, plantData.SelectNodes(HiddenStrings.HiddenStringTable.Get(4512)));

            return p;
        }


        private SimulationInfo ReadInfoData(XmlNode infoNode)
        {
            // Both solver flags stay false unless the optional solver element and its child are
            // both present.
            bool withConvergenceErrorHandling = false;
            bool exportVariables = false;
            //read Solvertype
            if (infoNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4536)).Count > 0 && infoNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4554))[0].SelectNodes(HiddenStrings.HiddenStringTable.Get(4572)).Count > 0)
            {
                // Only the first child of the first matching element is used; any further matches
                // are ignored.
                XmlNode solverNode = infoNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4590))[0].SelectNodes(HiddenStrings.HiddenStringTable.Get(4608))[0];
                // Convert.ToBoolean accepts "true" or "false" in any letter case and throws
                // FormatException on other text; the writer emits lowercase, so written files
                // parse.
                withConvergenceErrorHandling = Convert.ToBoolean(solverNode.Attributes[HiddenStrings.HiddenStringTable.Get(4626)].InnerText);
                exportVariables = Convert.ToBoolean(solverNode.Attributes[HiddenStrings.HiddenStringTable.Get(4648)].InnerText);
            }
            SimulationInfo info = new SimulationInfo(withConvergenceErrorHandling, exportVariables);

            //readTimecontroller

            double startTime = Convert.ToDouble(infoNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4676))[0].InnerText, CultureInfo.InvariantCulture);
            // Times are parsed with the invariant culture, so "0.5" reads as one half on every
            // locale, matching the invariant formatting in Plant2XML.
            double logInterval = Convert.ToDouble(infoNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4698))[0].InnerText, CultureInfo.InvariantCulture);
            double stopTime = Convert.ToDouble(infoNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4718))[0].InnerText, CultureInfo.InvariantCulture);
            TimeController myTimeController = null;
            // Three cases: no minimum step uses the three-argument constructor, a minimum alone
            // sets the maximum to stopTime, and both values are clamped before use.
            if (infoNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4744)).Count != 0)
            {
                double minStepSize = Convert.ToDouble(infoNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4778))[0].InnerText, CultureInfo.InvariantCulture);
                if (infoNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4812)).Count != 0)
                {
                    double maxStepSize = Convert.ToDouble(infoNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4846))[0].InnerText, CultureInfo.InvariantCulture);

                    //make sure maxStepSize has viable values
                    if (maxStepSize < minStepSize)
                    {
                        // The clamp to the minimum runs before the clamp to stopTime, so stopTime
                        // wins. For example, min 5, max 1 and stop 2 give max 5 after this step
                        // and 2 after the next one.
                        maxStepSize = minStepSize;
                    }
                    if (maxStepSize > stopTime)
                    {
                        // With min 0.01, max 20 and stop 10, max becomes 10, so no single step can
                        // pass the end of the run.
                        maxStepSize = stopTime;
                    }

                    myTimeController = new TimeController(startTime, stopTime, logInterval, minStepSize, maxStepSize);
                }
                else
                {
                    // Without a maximum, the whole span up to stopTime is the largest allowed
                    // step.
                    myTimeController = new TimeController(startTime, stopTime, logInterval, minStepSize, stopTime);                    
                }
            }
            else
            {
                myTimeController = new TimeController(startTime, stopTime, logInterval);                
            }            

            // The controller is attached after SimulationInfo is constructed, because the
            // constructor takes only the two solver flags.
            info.SetTimeControler(myTimeController);        

            return info;
        }

        private void AddComponentsToPlant(Plant p, XmlNodeList components)
        {
            foreach (XmlNode componentNode in components)
            {
                // The name, namespace and type attributes are read unconditionally, so each
                // component element must carry all three.
                string name = componentNode.Attributes[HiddenStrings.HiddenStringTable.Get(4880)].InnerText;
                string _namespace = componentNode.Attributes[HiddenStrings.HiddenStringTable.Get(4892)].InnerText;
                string typeName = componentNode.Attributes[HiddenStrings.HiddenStringTable.Get(4904)].InnerText;
                
                // The factory receives the name, type name and namespace read above together with
                // the plant's info, and returns the component that the settings below are applied
                // to.
                Component newComponent = ComponentFactory.Instance.CreateComponent(name, typeName, _namespace, p.Info);
                // The component is added to the plant before its values are read; parameters,
                // state variables, ports and subcomponents are then set on the same instance.
                p.AddComponent(newComponent);

                ReadParameterValues(newComponent, componentNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4922)));
                ReadStatevariableInitalValuesFromXML(newComponent, componentNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4944)));
                ReadPorts(newComponent, componentNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4974)));
                ReadSubComponentValues(newComponent, componentNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(4986)));
            }
        }

        private void ReadParameterValues(Component c, XmlNodeList parameters)
        {
            // Each parameter element gives a name attribute and its value as element text. The
            // name must resolve through GetParameter, and the parameter itself parses the text.
            string paramName;
            string paramValueString;

            foreach (XmlNode paramNode in parameters)
            {
                paramName = paramNode.Attributes[HiddenStrings.HiddenStringTable.Get(4998)].InnerText;
                paramValueString = paramNode.InnerText;
                c.GetParameter(paramName).SetValueFromString(paramValueString);
            }
        }

        private void ReadStatevariableInitalValuesFromXML(Component c, XmlNodeList statevariables)
        {
            // The initial value is optional per state variable, but the log flag attribute is read
            // every time and must be present.
            string statevarName;
            string statevarInitValueString;
            StateVariable var;
            bool logThis;

            foreach (XmlNode statevarNode in statevariables)
            {
                statevarName = statevarNode.Attributes[HiddenStrings.HiddenStringTable.Get(5010)].InnerText;
                var = c.GetStateVariable(statevarName);

                // When the attribute is absent, the state variable keeps whatever initial value
                // the component gave it.
                if (statevarNode.Attributes[HiddenStrings.HiddenStringTable.Get(5022)] != null)
                {
                    statevarInitValueString = statevarNode.Attributes[HiddenStrings.HiddenStringTable.Get(5050)].InnerText;
                    var.SetInitalValueFromString(statevarInitValueString);
                }

                // The lowercase "true" or "false" written by AddStateVariableNode parses here.
                logThis = Convert.ToBoolean(statevarNode.Attributes[HiddenStrings.HiddenStringTable.Get(5078)].InnerText, CultureInfo.InvariantCulture);
                var.LogThis = logThis;
            }
        }

        private void ReadPorts(Component c, XmlNodeList ports)
        {
            // Only the log flag is restored for ports; the text written into each port element by
            // AddPortNode is not read back.
            string portName;
            Port p;
            bool logThis;
            foreach (XmlNode portNode in ports)
            {
                portName = portNode.Attributes[HiddenStrings.HiddenStringTable.Get(5096)].InnerText;
                p = c.GetPort(portName);
                logThis = Convert.ToBoolean(portNode.Attributes[HiddenStrings.HiddenStringTable.Get(5108)].InnerText, CultureInfo.InvariantCulture);
                p.LogThis = logThis;
            }
        }



        private void ReadSubComponentValues(Component c, XmlNodeList subComponents)
        {
            // Each subcomponent element is turned into a SubComponent of c through the factory,
            // then its parameters, port log flags and state variables are applied in that order.
            string subComponentName;
            string subComponentTypeName;
            SubComponent subComponent;

            foreach (XmlNode subComponentNode in subComponents)
            {
                subComponentName = subComponentNode.Attributes[HiddenStrings.HiddenStringTable.Get(5126)].InnerText;
                subComponentTypeName = subComponentNode.Attributes[HiddenStrings.HiddenStringTable.Get(5138)].InnerText;
                
                subComponent = ComponentFactory.Instance.CreateSubComponent(c, subComponentName, subComponentTypeName);

                string paramName;
                string paramValueString;
                // The parameter handling mirrors ReadParameterValues, but resolves names on the
                // subcomponent rather than on its parent.
                foreach (XmlNode paramNode in subComponentNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(5150)))
                {
                    paramName = paramNode.Attributes[HiddenStrings.HiddenStringTable.Get(5172)].InnerText;
                    paramValueString = paramNode.InnerText;
                    subComponent.GetParameter(paramName).SetValueFromString(paramValueString);
                }
                
                string portName;
                Port p;
                bool logThis;
                foreach (XmlNode portNode in subComponentNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(5184)))
                {
                    portName = portNode.Attributes[HiddenStrings.HiddenStringTable.Get(5196)].InnerText;
                    p = subComponent.GetPort(portName);
                    logThis = Convert.ToBoolean(portNode.Attributes[HiddenStrings.HiddenStringTable.Get(5208)].InnerText, CultureInfo.InvariantCulture);
                    p.LogThis = logThis;
                }

                string statevarName;
                StateVariable var;
                bool logThisVar;
                // The log flag is set before the optional initial value, which reverses the order
                // used for top-level state variables.
                foreach (XmlNode statevarNode in subComponentNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(5226)))
                {
                    statevarName = statevarNode.Attributes[HiddenStrings.HiddenStringTable.Get(5256)].InnerText;
                    // A name qualified with the subcomponent type is reduced to the bare name. For
                    // example, with type "Pump", "Pump.level" becomes "level", while "level" is
                    // used unchanged.
                    if (statevarName.StartsWith(subComponentTypeName + '.'))
                    {
                        statevarName = statevarName.Remove(0, subComponentTypeName.Length + 1);
                    }
                    var = subComponent.GetStateVariable(statevarName);
                    logThisVar = Convert.ToBoolean(statevarNode.Attributes[HiddenStrings.HiddenStringTable.Get(5268)].InnerText, CultureInfo.InvariantCulture);
                    var.LogThis = logThisVar;

                    if (statevarNode.Attributes[HiddenStrings.HiddenStringTable.Get(5286)] != null)
                    {
                        var.SetInitalValueFromString(statevarNode.Attributes[HiddenStrings.HiddenStringTable.Get(5314)].InnerText);
                    }
                }
            }
        }

        private void AddConnectionsToPlant(Plant p, XmlNodeList connectionsFromXML)
        {
            // Each connection element lists connected ports; the first port creates the Connection
            // and every later port joins it.
            Connection conn = null;
            foreach (XmlNode conNode in connectionsFromXML)
            {
                // The connection is reset for each element so that ports from one connection never
                // join the previous one.
                conn = null;
                foreach (XmlNode connectedPortNode in conNode.SelectNodes(HiddenStrings.HiddenStringTable.Get(5342)))
                {
                    Component component = p.GetComponent(connectedPortNode.Attributes[HiddenStrings.HiddenStringTable.Get(5354)].InnerText);
                    Port port = component.GetPort(connectedPortNode.Attributes[HiddenStrings.HiddenStringTable.Get(5384)].InnerText);

                    // The first port's MakeConnection creates the shared Connection object that
                    // the remaining ports attach to.
                    if (conn == null)
                    {
                        conn = port.MakeConnection();
                    }
                    else
                    {
                        port.SetConnection(conn);
                        // Each joining port extends the name. For ports A, B and C, the final name
                        // is A's connection name, then the separator and B.FullName, then the
                        // separator and C.FullName.
                        string newName = conn.Name + HiddenStrings.HiddenStringTable.Get(5396) + port.FullName;
                        conn.name = newName;
                    }
                }

                // The value attribute is optional; when present, it sets the connection's initial
                // value after all ports are attached.
                if (conNode.Attributes[HiddenStrings.HiddenStringTable.Get(5406)] != null)
                {
                    conn.SetInitalValueFromString(conNode.Attributes[HiddenStrings.HiddenStringTable.Get(5434)].InnerText);
                }
                p.AddConnection(conn);
            }
        }


        public XmlDocument Plant2XML(Plant p, string filename)
        {
            // The document is built in memory, then written with XmlDocument.Save, which replaces
            // any existing file of that name. The same document is returned for further use.
            XmlDocument outDoc = Plant2XML(p);
            outDoc.Save(filename);
            return outDoc;
        }

        public string PlantToHash(Plant p)
        {
            // Builds an MD5 fingerprint in three levels: each subcomponent's values are hashed to
            // a string, that string is appended to its component's stream, each component hash is
            // appended to the plant stream, and the plant stream is hashed last.
            UnicodeEncoding ByteConverter = new UnicodeEncoding();
            MemoryStream converterStream = new MemoryStream();

            //global data            
            AppendToStream(converterStream, ByteConverter, (p.Info.StartTime.ToString(CultureInfo.InvariantCulture)));
            // Strings are written back to back with no separator; the result depends only on the
            // concatenated UTF-16 bytes, in this exact order.
            AppendToStream(converterStream, ByteConverter, (p.Info.StopTime.ToString(CultureInfo.InvariantCulture)));
            AppendToStream(converterStream, ByteConverter, (p.Info.LogInterval.ToString(CultureInfo.InvariantCulture)));
            AppendToStream(converterStream, ByteConverter, (p.Info.MinStepSize.ToString(CultureInfo.InvariantCulture)));
            AppendToStream(converterStream, ByteConverter, (p.Info.MaxStepSize.ToString(CultureInfo.InvariantCulture)));

            // The time data is included only when it is non-empty, matching Plant2XML, which also
            // omits the element in that case.
            string time = p.Info.ReturnTimeDataAsString();
            if (time != "")
            {
                AppendToStream(converterStream, ByteConverter, (time));
            }

            // bool.ToString gives "True" or "False" here, unlike the lowercased flags below.
            // Changing either casing changes the hash for the same plant.
            AppendToStream(converterStream, ByteConverter, (p.Info.LogAllTimes.ToString(CultureInfo.InvariantCulture)));
            AppendToStream(converterStream, ByteConverter, (p.Info.LogAllFields.ToString(CultureInfo.InvariantCulture)));

            foreach (Component c in p.Components)
            {
                // Each component has its own stream, so the plant stream receives only a
                // fixed-size hash string per component rather than all of its raw values.
                MemoryStream componentConverterStream = new MemoryStream();
                AppendToStream(componentConverterStream, ByteConverter, (c.Name));
                AppendToStream(componentConverterStream, ByteConverter, (c.GetType().Namespace));
                AppendToStream(componentConverterStream, ByteConverter, (c.GetType().Name));

                // Component values are appended as parameters, state variables, then ports;
                // reordering any of them changes the result.
                foreach (Parameter param in c.Parameters)
                {
                    AppendToStream(componentConverterStream, ByteConverter, (param.Name));
                    AppendToStream(componentConverterStream, ByteConverter, (param.ValueString));
                }

                foreach (StateVariable varComp in c.StateVariablesOfComponent)
                {
                    AppendToStream(componentConverterStream, ByteConverter, (varComp.Name));
                    AppendToStream(componentConverterStream, ByteConverter, (varComp.InitalValueAsString()));
                    AppendToStream(componentConverterStream, ByteConverter, (varComp.LogThis.ToString(CultureInfo.InvariantCulture).ToLower()));
                }

                foreach (Port portComp in c.PortsOfComponent)
                {
                    AppendToStream(componentConverterStream, ByteConverter, (portComp.Name));
                    AppendToStream(componentConverterStream, ByteConverter, (portComp.LogThis.ToString(CultureInfo.InvariantCulture).ToLower()));
                }

                foreach (SubComponent subComponent in c.SubComponents)
                {
                    // A fresh stream per subcomponent is hashed and its hex string is appended to
                    // the component stream after the component's own ports.
                    MemoryStream subComponentConverterStream = new MemoryStream();

                    AppendToStream(subComponentConverterStream, ByteConverter, (subComponent.Type));
                    AppendToStream(subComponentConverterStream, ByteConverter, (subComponent.Name));

                    foreach (Parameter param in subComponent.Parameters)
                    {
                        AppendToStream(subComponentConverterStream, ByteConverter, (param.Name));
                        AppendToStream(subComponentConverterStream, ByteConverter, (param.ValueString));
                    }

                    foreach (StateVariable varComp in subComponent.StateVariables)
                    {
                        AppendToStream(subComponentConverterStream, ByteConverter, (varComp.Name));
                        AppendToStream(subComponentConverterStream, ByteConverter, (varComp.InitalValueAsString()));
                        AppendToStream(subComponentConverterStream, ByteConverter, (varComp.LogThis.ToString(CultureInfo.InvariantCulture).ToLower()));
                    }

                    foreach (Port portComp in subComponent.Ports)
                    {
                        AppendToStream(subComponentConverterStream, ByteConverter, (portComp.Name));
                        AppendToStream(subComponentConverterStream, ByteConverter, (portComp.LogThis.ToString(CultureInfo.InvariantCulture).ToLower()));
                    }


                    // convert the byte Stream to string
                    AppendToStream(componentConverterStream, ByteConverter, ComputeHashFromStream(subComponentConverterStream));
                }

                // convert the byte Stream to string
                AppendToStream(converterStream, ByteConverter, ComputeHashFromStream(componentConverterStream));
            }

            // convert the byte Stream to string
            return ComputeHashFromStream(converterStream);
        }

        private string ComputeHashFromStream(MemoryStream converterStream)
        {
            // Writing leaves the stream position at the end, and ComputeHash reads from the
            // current position. Without this rewind, every call would hash an empty input.
            converterStream.Seek(0, System.IO.SeekOrigin.Begin);

            MD5 md5Hasher = new MD5CryptoServiceProvider();
            // MD5 always yields 16 bytes, whatever the stream length.
            byte[] hashedDataBytes = md5Hasher.ComputeHash(converterStream);

            StringBuilder retStr = new StringBuilder();
            foreach (byte b in hashedDataBytes)
            {
                // Each byte is formatted with the looked-up format string and lowercased before
                // the bytes are joined in order.
                retStr.Append(b.ToString(HiddenStrings.HiddenStringTable.Get(5462)).ToLower());
            }

            return retStr.ToString();
        }

        private void AppendToStream(MemoryStream converterStream, UnicodeEncoding ByteConverter, string appendString)
        {
            // UnicodeEncoding.GetBytes returns UTF-16 little-endian bytes without a byte order
            // mark, two bytes per character for "ab" and similar text.
            byte[] byteData = ByteConverter.GetBytes(appendString);
            converterStream.Write(byteData, 0, byteData.Length);
        }

        public XmlDocument Plant2XML(Plant p)
        {
            // Builds the full document: a versioned root, an info element holding the time and log
            // settings, then component and connection data from Plant2PlantNode.
            XmlDocument outDoc = new XmlDocument();

            // The root element carries a version attribute with a fixed looked-up value.
            XmlNode root = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5470));
            XmlAttribute version = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(5490));
            version.InnerText = HiddenStrings.HiddenStringTable.Get(5508);
            root.Attributes.Append(version);

            outDoc.AppendChild(root);

            // The root variable is reused for the info element, which is appended under the
            // document element.
            root = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5518));
            outDoc.DocumentElement.AppendChild(root);

            XmlNode globalData = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5542));
            globalData.InnerText = p.Info.StartTime.ToString(CultureInfo.InvariantCulture);
            // XmlNode's string indexer returns the first child element with that name, so each
            // value lands inside the info element just created.
            outDoc.DocumentElement[HiddenStrings.HiddenStringTable.Get(5564)].AppendChild(globalData);
            globalData = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5588));

            globalData.InnerText = p.Info.StopTime.ToString(CultureInfo.InvariantCulture);

            outDoc.DocumentElement[HiddenStrings.HiddenStringTable.Get(5608)].AppendChild(globalData);
            globalData = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5632));
            globalData.InnerText = p.Info.LogInterval.ToString(CultureInfo.InvariantCulture);
            outDoc.DocumentElement[HiddenStrings.HiddenStringTable.Get(5658)].AppendChild(globalData);

            globalData = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5682));
            globalData.InnerText = p.Info.MinStepSize.ToString(CultureInfo.InvariantCulture);
            outDoc.DocumentElement[HiddenStrings.HiddenStringTable.Get(5716)].AppendChild(globalData);

            globalData = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5740));
            globalData.InnerText = p.Info.MaxStepSize.ToString(CultureInfo.InvariantCulture);
            outDoc.DocumentElement[HiddenStrings.HiddenStringTable.Get(5774)].AppendChild(globalData);

            // Empty time data produces no element at all, mirroring PlantToHash.
            string time = p.Info.ReturnTimeDataAsString();
            if (time != "")
            {
                globalData = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5798));
                globalData.InnerText = time;
                outDoc.DocumentElement[HiddenStrings.HiddenStringTable.Get(5810)].AppendChild(globalData);
            }

            // Both logging flags become attributes of one element nested in a container element
            // under the info element.
            globalData = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5834));
            outDoc.DocumentElement[HiddenStrings.HiddenStringTable.Get(5852)].AppendChild(globalData);
            XmlNode logtimes = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5876));
            XmlAttribute attr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(5894));
            // Lowercase "true" and "false" parse with Convert.ToBoolean when read.
            attr.InnerText = p.Info.LogAllTimes.ToString().ToLower();
            logtimes.Attributes.Append(attr);
            attr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(5922));
            attr.InnerText = p.Info.LogAllFields.ToString().ToLower();
            logtimes.Attributes.Append(attr);
            globalData.AppendChild(logtimes);

            // The document is passed by ref to match the static signature; the same instance is
            // filled in place.
            Plant2PlantNode(p, ref outDoc);

            return outDoc;
        }

        /// <summary>
        /// convert a plant into xml data
        /// Attention: relies on order in the list of components
        /// </summary>
        /// <param name="plant">\c Plant to convert</param>
        /// <param name="outDoc">\c XmlDocument to convert to</param>
        public static void Plant2PlantNode(Plant plant, ref XmlDocument outDoc)
        {
            // A container element is appended to the document element first, and the components
            // are then appended to the child found by name.
            XmlNode allComponentsNode = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5944));
            outDoc.DocumentElement.AppendChild(allComponentsNode);

            //get component type and name, and all parameter
            foreach (Component c in plant.Components)
            {
                // Each component element carries name, namespace and type name from the runtime
                // type, which XML2Plant hands back to ComponentFactory.
                XmlNode componentNode = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(5958));

                XmlAttribute nAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(5980));
                nAttr.InnerText = c.Name;
                componentNode.Attributes.Append(nAttr);

                XmlAttribute namespaceAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(5992));
                namespaceAttr.InnerText = c.GetType().Namespace;
                componentNode.Attributes.Append(namespaceAttr);

                XmlAttribute tAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6010));
                tAttr.InnerText = c.GetType().Name;
                componentNode.Attributes.Append(tAttr);

                foreach (Parameter param in c.Parameters)
                {
                    AddParameterNode(param, outDoc, componentNode);
                }

                foreach (StateVariable varComp in c.StateVariablesOfComponent)
                {
                    AddStateVariableNode(varComp, outDoc, componentNode);
                }

                foreach (Port portComp in c.PortsOfComponent)
                {
                    AddPortNode(portComp, outDoc, componentNode);
                }

                // Each subcomponent element carries type and name, then parameters, ports and
                // state variables, and is nested inside its component element.
                foreach (SubComponent subComponent in c.SubComponents)
                {
                    XmlNode subComponentNode = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(6022));

                    XmlAttribute subComponentTypeAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6034));
                    subComponentTypeAttr.InnerText = subComponent.Type;
                    subComponentNode.Attributes.Append(subComponentTypeAttr);

                    XmlAttribute subComponentNameAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6046));
                    subComponentNameAttr.InnerText = subComponent.Name;
                    subComponentNode.Attributes.Append(subComponentNameAttr);


                    foreach (Parameter param in subComponent.Parameters)
                    {
                        AddParameterNode(param, outDoc, subComponentNode);
                    }

                    foreach (Port portComp in subComponent.Ports)
                    {
                        AddPortNode(portComp, outDoc, subComponentNode);
                    }

                    foreach (StateVariable varComp in subComponent.StateVariables)
                    {
                        AddStateVariableNode(varComp, outDoc, subComponentNode);
                    }


                    componentNode.AppendChild(subComponentNode);
                }

                //push to stack
                outDoc.DocumentElement[HiddenStrings.HiddenStringTable.Get(6058)].AppendChild(componentNode);
            }

            //get connections and push it on the stack
            Dictionary<Connection, XmlNode> xmlConnections = new Dictionary<Connection, XmlNode>();
            // Connections are gathered in a second pass over the same components, so each
            // Connection object becomes one element no matter how many ports share it.
            foreach (Component c in plant.Components)
            {
                foreach (Port port in c.PortsOfComponent)
                {
                    AddConnectionData(outDoc, c, port, xmlConnections);
                }
                foreach (SubComponent subComponent in c.SubComponents)
                {
                    foreach (Port port in subComponent.Ports)
                    {
                        // Ports of a subcomponent are recorded under the owning component's name
                        // c, not under the subcomponent.
                        AddConnectionData(outDoc, c, port, xmlConnections);
                    }
                }
            }

            // Connection elements are appended only after every port has been visited, so each
            // element already lists all of its ports.
            foreach (var con in xmlConnections)
            {
                outDoc.DocumentElement[HiddenStrings.HiddenStringTable.Get(6072)].AppendChild(con.Value);
            }
        }

        private static void AddConnectionData(XmlDocument outDoc, Component c, Port port, Dictionary<Connection, XmlNode> xmlConnections)
        {
            // Unconnected ports produce nothing.
            if (port.Connection != null)
            {
                // The Connection object is the dictionary key, so later ports that share the same
                // object extend the existing element rather than creating a second one.
                if (!xmlConnections.ContainsKey(port.Connection))
                {
                    XmlNode con = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(6086));
                    XmlAttribute valueAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6110));
                    // If reading the initial value throws, the attribute is still written, with an
                    // empty value.
                    try
                    {
                        //value of connection may be strange
                        valueAttr.InnerText = port.Connection.InitalValueAsString();
                    }
                    catch (Exception)
                    {
                        valueAttr.InnerText = "";
                    }                    
                    con.Attributes.Append(valueAttr);
                    AddPortNodeToConnection(outDoc, con, port, c);
                    // The element is registered after its first port is added; the port order
                    // inside it follows the component order of the plant.
                    xmlConnections.Add(port.Connection, con);
                }
                else
                {
                    AddPortNodeToConnection(outDoc, xmlConnections[port.Connection], port, c);
                }
            }
        }

        private static void AddPortNodeToConnection(XmlDocument outDoc, XmlNode connectionNode, Port p, Component component)
        {
            // Each port reference stores the component name and the port name, the two lookups
            // AddConnectionsToPlant uses.
            XmlNode portNode = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(6138));
            XmlAttribute compAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6150));
            compAttr.InnerText = component.Name;
            portNode.Attributes.Append(compAttr);
            XmlAttribute portAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6180));
            portAttr.InnerText = p.Name;
            portNode.Attributes.Append(portAttr);

            connectionNode.AppendChild(portNode);
        }

        private static void AddPortNode(Port port, XmlDocument outDoc, XmlNode componentNode)
        {
            XmlNode portNode = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(6192));
            // The element text holds the port's data string, while the name and lowercase log flag
            // go into attributes.
            portNode.InnerText = port.ReturnDataAsString();

            XmlAttribute portAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6204));
            portAttr.InnerText = port.Name;
            portNode.Attributes.Append(portAttr);

            XmlAttribute portLogThisAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6216));
            portLogThisAttr.InnerText = port.LogThis.ToString(CultureInfo.InvariantCulture).ToLower();
            portNode.Attributes.Append(portLogThisAttr);

            componentNode.AppendChild(portNode);
        }

        private static void AddStateVariableNode(StateVariable varComp, XmlDocument outDoc, XmlNode componentNode)
        {
            XmlNode stateNode = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(6234));
            // The element text holds the current data; the initial value and the log flag go into
            // attributes that the reader restores.
            stateNode.InnerText = varComp.ReturnDataAsString();

            XmlAttribute stateAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6264));
            stateAttr.InnerText = varComp.Name;
            stateNode.Attributes.Append(stateAttr);

            XmlAttribute stateInitValueAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6276));
            stateInitValueAttr.InnerText = varComp.InitalValueAsString();
            stateNode.Attributes.Append(stateInitValueAttr);

            XmlAttribute stateLogThisAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6304));
            stateLogThisAttr.InnerText = varComp.LogThis.ToString(CultureInfo.InvariantCulture).ToLower();
            stateNode.Attributes.Append(stateLogThisAttr);

            componentNode.AppendChild(stateNode);
        }

        private static void AddParameterNode(IParameter param, XmlDocument outDoc, XmlNode componentNode)
        {
            // A name attribute and the value as element text, the form ReadParameterValues and
            // ReadSubComponentValues parse.
            XmlNode pNode = outDoc.CreateElement(HiddenStrings.HiddenStringTable.Get(6322));
            XmlAttribute pAttr = outDoc.CreateAttribute(HiddenStrings.HiddenStringTable.Get(6344));
            pAttr.InnerText = param.Name;
            pNode.Attributes.Append(pAttr);
            pNode.InnerText = param.ValueString;

            componentNode.AppendChild(pNode);
        }


        /// <summary>
        /// Holds a name, a value string and a context through plain get and set with no checks; it
        /// implements IParameter, so it fits AddParameterNode.
        /// </summary>
        private class SimpleParameter : IParameter
        {
            //Member variables
            //--------------------------------------------------------------------
            private string _name;
            private string _value;
            private ContextType _context;

            //Properties
            //--------------------------------------------------------------------
            public string Name
            {
                get { return _name; }
                set { _name = value; }
            }
            public string ValueString
            {
                get { return _value; }
                set { _value = value; }
            }

            public ContextType Context
            {
                get { return _context; }
                set { _context = value; }
            }
        }

    }


}
