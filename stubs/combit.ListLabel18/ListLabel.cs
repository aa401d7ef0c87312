// Plain stand-in for the combit List & Label 18 report engine. It renders no layout, opens no
// designer or viewer window and talks to no printer: it collects the variables and the table
// records the code hands it and, at the end of a print job, writes them as a plain HTML page,
// in preview mode as the preview file "<project name>.lbl" in the temp path, in export mode as the
// file named by the "Html" export's "Filename" parameter (relative names in the temp path).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;

namespace combit.ListLabel18
{
    public class ListLabel : IDisposable
    {
        public ListLabel()
        {
            Variables = new LlDataCollection();
            Fields = new LlDataCollection();
            ProjectParameters = new LlProjectParameterCollection();
            Core = new LlCore(this);
        }

        public string LicensingInfo { get; set; }

        public LlLanguage Language { get; set; }

        public LlDebug Debug { get; set; }

        public string DebugLogFilePath { get; set; }

        public bool IncrementalPreview { get; set; }

        public LlDataCollection Variables { get; private set; }

        public LlDataCollection Fields { get; private set; }

        public LlProjectParameterCollection ProjectParameters { get; private set; }

        public LlCore Core { get; private set; }

        /// <summary>Raised by the preview viewer, which this stand-in does not have.</summary>
#pragma warning disable 67
        public event EventHandler<ViewerButtonClickedEventArgs> ViewerButtonClicked;
#pragma warning restore 67

        internal void Log(string format, params object[] args)
        {
            if ((Debug & LlDebug.LogToFile) != 0 && !string.IsNullOrEmpty(DebugLogFilePath))
            {
                File.AppendAllText(DebugLogFilePath, DateTime.Now.ToString("s") + " " + string.Format(format, args) + Environment.NewLine);
            }
        }

        public void Dispose()
        {
        }
    }

    /// <summary>Named values (variables, or the fields of the current record); adding a name again replaces its value.</summary>
    public class LlDataCollection : IDisposable
    {
        internal readonly Dictionary<string, object> Values = new Dictionary<string, object>();
        internal readonly List<string> Names = new List<string>();
        /// <summary>The names added since the last record was taken, in order.</summary>
        internal readonly List<string> Added = new List<string>();

        public void Add(string name, object value)
        {
            if (!Values.ContainsKey(name))
            {
                Names.Add(name);
            }
            if (!Added.Contains(name))
            {
                Added.Add(name);
            }
            Values[name] = value;
        }

        public void Dispose()
        {
            Values.Clear();
            Names.Clear();
            Added.Clear();
        }
    }

    public class LlProjectParameterCollection
    {
        private readonly Dictionary<LlProjectParameter, LlProjectParameterValue> parameters = new Dictionary<LlProjectParameter, LlProjectParameterValue>();

        public LlProjectParameterValue this[LlProjectParameter parameter]
        {
            get
            {
                LlProjectParameterValue value;
                if (!parameters.TryGetValue(parameter, out value))
                {
                    parameters[parameter] = value = new LlProjectParameterValue();
                }
                return value;
            }
        }
    }

    public class LlProjectParameterValue
    {
        public string Value { get; set; }
    }

    /// <summary>The engine's print-job calls.</summary>
    public class LlCore : IDisposable
    {
        private readonly ListLabel owner;
        private readonly Dictionary<string, string> exportParameters = new Dictionary<string, string>();
        private readonly List<Dictionary<string, object>> records = new List<Dictionary<string, object>>();
        private readonly List<string> fieldNames = new List<string>();
        private string tempPath = Path.GetTempPath();
        private string table;
        private string project;
        private LlPrintMode mode;

        internal LlCore(ListLabel owner)
        {
            this.owner = owner;
        }

        public int LlPreviewSetTempPath(string path)
        {
            tempPath = path;
            return 0;
        }

        public int LlDbAddTable(string tableName)
        {
            table = tableName;
            return 0;
        }

        public int LlSetOption(LlOption option, int value)
        {
            return 0;
        }

        public int LlXSetParameter(LlExtensionType extensionType, string extensionName, string key, string value)
        {
            exportParameters[extensionName + "." + key] = value;
            return 0;
        }

        public int LlPrintSetOptionString(LlPrintOptionString option, string value)
        {
            return 0;
        }

        public int LlPrintStart(LlProject projectType, string projectFile, LlPrintMode printMode)
        {
            project = projectFile;
            mode = printMode;
            records.Clear();
            fieldNames.Clear();
            owner.Fields.Added.Clear();
            owner.Log("LlPrintStart {0} {1}", projectFile, printMode);
            return 0;
        }

        /// <summary>Starts a page; the stand-in has no pages.</summary>
        public int LlPrint()
        {
            return 0;
        }

        /// <summary>Takes the fields set since the last record as one record. Never reports a full page (-998).</summary>
        public int LlPrintFields()
        {
            var fields = owner.Fields;
            records.Add(fields.Added.ToDictionary(n => n, n => fields.Values[n]));
            fieldNames.AddRange(fields.Added.Where(n => !fieldNames.Contains(n)));
            fields.Added.Clear();
            return 0;
        }

        public int LlPrintFieldsEnd()
        {
            return 0;
        }

        /// <summary>Ends the print job and writes its file.</summary>
        public int LlPrintEnd()
        {
            var name = Path.GetFileNameWithoutExtension(project ?? "report");
            string file;
            if (mode == LlPrintMode.Preview)
            {
                file = Path.Combine(tempPath, name + ".lbl");
            }
            else
            {
                string exportName;
                file = Path.Combine(tempPath, exportParameters.TryGetValue("Html.Filename", out exportName) ? exportName : name + ".htm");
            }
            File.WriteAllText(file, ToHtml(name), new UTF8Encoding(false));
            owner.Log("LlPrintEnd wrote {0}: {1} variables, {2} records", file, owner.Variables.Names.Count, records.Count);
            return 0;
        }

        /// <summary>The viewer is not available in this stand-in: nothing is shown.</summary>
        public int LlPreviewDisplay(string previewFile, string path, IntPtr parentWindow)
        {
            owner.Log("LlPreviewDisplay {0}", previewFile);
            return 0;
        }

        /// <summary>The layout designer is not available in this stand-in: the project file is left as it is.</summary>
        public int LlDefineLayout(IntPtr parentWindow, string title, LlProject projectType, string projectFile)
        {
            owner.Log("LlDefineLayout {0}", projectFile);
            return 0;
        }

        private string ToHtml(string title)
        {
            var html = new StringBuilder();
            html.AppendFormat("<!DOCTYPE html>\n<html><head><meta charset=\"utf-8\"><title>{0}</title></head><body>\n", Encode(title));
            html.Append("<table>\n");
            foreach (var name in owner.Variables.Names)
            {
                html.AppendFormat("<tr><th>{0}</th><td>{1}</td></tr>\n", Encode(name), Cell(owner.Variables.Values[name]));
            }
            html.Append("</table>\n");
            html.AppendFormat("<h2>{0}</h2>\n<table>\n<tr>", Encode(table));
            foreach (var name in fieldNames)
            {
                html.AppendFormat("<th>{0}</th>", Encode(name));
            }
            html.Append("</tr>\n");
            foreach (var record in records)
            {
                html.Append("<tr>");
                foreach (var name in fieldNames)
                {
                    object value;
                    html.AppendFormat("<td>{0}</td>", record.TryGetValue(name, out value) ? Cell(value) : string.Empty);
                }
                html.Append("</tr>\n");
            }
            html.Append("</table>\n</body></html>\n");
            return html.ToString();
        }

        private static string Cell(object value)
        {
            var image = value as Image;
            if (image == null)
            {
                return Encode(Convert.ToString(value));
            }
            using (var png = new MemoryStream())
            {
                image.Save(png, ImageFormat.Png);
                return string.Format("<img src=\"data:image/png;base64,{0}\">", Convert.ToBase64String(png.ToArray()));
            }
        }

        private static string Encode(string text)
        {
            return WebUtility.HtmlEncode(text ?? string.Empty);
        }

        public void Dispose()
        {
        }
    }
}
