/*
 * Validates an XmlDocument against the consumer-definition schema at
 * ConfigInfo.VerbraucherDefinitionXsdPath. The schema is loaded once and reused on all later
 * calls.
 */
namespace QuareTix.PV.Main.Consumption;

using System;
using System.IO;
using System.Xml;
using System.Xml.Schema;
using System.Windows.Forms;
using Main.ProgramConfiguration;
using Main.Properties;

public class XMLValidator
{
    /// <summary>
    /// Set after the first successful load; stays null if loading throws, so the next call tries
    /// again.
    /// </summary>
    private static XmlSchemaSet schemas;

    internal static void validateXmlDoc(XmlDocument doc)
    {
        string path = ConfigInfo.VerbraucherDefinitionXsdPath;
        FileStream stream;

        if (schemas == null)
        {
            try
            {
                stream = new FileStream(path, FileMode.Open, FileAccess.Read);
                using (stream)
                {
                    var schemaSet = new XmlSchemaSet();
                    schemaSet.Add(string.Empty, XmlReader.Create(stream));
                    schemas = schemaSet;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        doc.Schemas = schemas;
        try
        {
            // Because the handler is null, a schema error is thrown as
            // XmlSchemaValidationException.
            doc.Validate(null);
        }
        catch (XmlSchemaValidationException validationException)
        {
            var node = (XmlNode)validationException.SourceObject;
            var msg = validationException.Message;

            if (node != null)
            {
                // Appends the failing node's name and inner XML to the message. The new exception
                // keeps the original one as its inner exception, along with its line and position.
                msg = msg + Resources.RS_XMLValidationException + node.Name + ":" + node.InnerXml + ")";
            }

            throw new XmlSchemaValidationException(msg, validationException, validationException.LineNumber, validationException.LinePosition);
        }
        catch (Exception ex)
        {
            // Other errors are shown in a message box and rethrown; schema errors take the branch
            // above and show no box.
            MessageBox.Show(ex.Message);
            throw;
        }
    }
}
