/*
 * Renders a table of name/value rows through a List & Label engine as an on-screen preview, a file
 * export or the layout designer. StartReport stores the rows and the mode, then InitLL sets
 * language, logging and the temp path and registers every pair as a variable or a field. In Word
 * and Report mode PrintVariablesSimple opens a print job, sets variables, prints and streams field
 * rows through PrintTable. Report mode then shows the preview file from TempDir. Any Bitmap values
 * in the rows are disposed when StartReport finishes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Main.Properties;
using System.IO;
using combit.ListLabel18;
using QuareTix.Common;
using System.Drawing;
using System.Diagnostics;


namespace QuareTix.PV.Main.Presentation
{
	/// <summary>
	/// One row of name/value pairs; IsVariable decides whether InitLL adds them to the engine's
	/// Variables or its Fields.
	/// </summary>
	public class ReportLine
	{
		public ReportLine(bool isVariable)
		{
			this.TabellenName = "Modul";
			this.IsVariable = isVariable;
			this.NameWert = new Dictionary<string, object>();
		}
		public bool IsVariable { get; set; }
		public IDictionary<string, object> NameWert { get; private set; }
		public void AddValue(string name, object value)
		{
			// Keys are prefixed with the table name, so name "Power" is stored as "Modul.Power";
			// adding the same name twice throws, because Dictionary.Add rejects duplicate keys.
			this.NameWert.Add(this.TabellenName + "." + name, value);
		}
		public void AddLLParameter(string name, object value)
		{
			// Stores the name without the table prefix.
			this.NameWert.Add(name, value);
		}
		/// <summary>
		/// Changing this after AddValue does not rename keys that are already stored.
		/// </summary>
		public string TabellenName;
	}
	public class PrintModule : IDisposable
	{
		private const string LicensingInfo = "YOUR_LL_LICENSING_INFO";

		public PrintModule()
		{
			this.LL = new ListLabel();
            this.LL.LicensingInfo = LicensingInfo;
			
		}

        public string DesignTemplate { get; set; }
        public string Dir { get; set; }
        public string TempDir { get; set; }
        public IntPtr Handle { get; set; }
        public string Language { get; set; }
        public string Projektname { get; set; }

		private void SetLLLanguage()
		{
			// Codes not matched below leave LL.Language as it was.
			if(Language == "de")
			{
				LL.Language = LlLanguage.German;
			}
			if(Language == "en")
			{
				LL.Language = LlLanguage.English;
			}
			if(Language == "fr")
			{
				LL.Language = LlLanguage.French;
			}
			if(Language == "es")
			{
				LL.Language = LlLanguage.Spanish;
			}
			if(Language == "it")
			{
				LL.Language = LlLanguage.Italian;
			}
			if(Language == "be")
			{
				LL.Language = LlLanguage.Polish;
			}

		}
		private string LLLogFilePath { get { return Path.Combine(this.Dir, "LLTrace.txt"); } } 
		private void InitLL()
		{
			SetLLLanguage();
			// Logging is switched on only if LLTrace.txt already exists in Dir.
			if (File.Exists(this.LLLogFilePath))
			{
				this.LL.Debug = LlDebug.Enabled | LlDebug.LogToFile;
				this.LL.DebugLogFilePath = LLLogFilePath;
			}
			else
			{
				this.LL.Debug = LlDebug.Off;
			}

			// This reassigns TempDir itself, so StartReport later looks for the preview file in
			// the fallback directory.
			if(!Directory.Exists(this.TempDir) || FileFunctions.IsDirLocked(this.TempDir))
				TempDir = System.IO.Path.GetDirectoryName(this.DesignTemplate);
			this.LL.Core.LlPreviewSetTempPath(TempDir);
			// The table is named after the first line's TabellenName, so the content needs at
			// least one line.
			this.LL.Core.LlDbAddTable(this.reportTable[0].TabellenName);
			
			foreach (var element in reportTable)
			{
				for (int i = 0; i < element.NameWert.Count; i++)
				{
					if (element.IsVariable)
						this.LL.Variables.Add(element.NameWert.ElementAt(i).Key, element.NameWert.ElementAt(i).Value);
					else
						this.LL.Fields.Add(element.NameWert.ElementAt(i).Key, element.NameWert.ElementAt(i).Value);
				}
		
			}
		}
		private void PrintVariablesSimple()
		{
			bool printStarted = false;
			try
			{
				// If the job could not start, LlPrintEnd is not called.
				if(!StartLLWithPreviewWindow())
					return;
				printStarted = true;
				var variabels = from a in reportTable where a.IsVariable == true select a;
				foreach (var element in variabels)
				{
					// Only the first pair of each variable line is set again; its other pairs keep
					// the values set in InitLL.
					this.LL.Variables.Add(element.NameWert.ElementAt(0).Key, element.NameWert.ElementAt(0).Value);
				}
				this.LL.Core.LlPrint();
				PrintTable();

				// The flag is cleared first so that the finally block does not end the job a
				// second time.
				printStarted = false;
				this.LL.Core.LlPrintEnd();

			}
			catch (LL_User_Aborted_Exception)
			{
				// do nothing...
			}
			catch (Exception e)
			{
				MessageBox.Show(Resources.RS_DiePraesentationKannNichtErzeugtWerden + "\n" + e.Message);
			}
			finally
			{
				if (printStarted)
					this.LL.Core.LlPrintEnd();
			}
		}

        public bool IsTrial { get; set; }



        public void StartReport(ReportTable content, ReportMode reportMode)
		{
			this.ReportMode = reportMode;
		    reportTable = content;
			InitLL();
           
            if (ReportMode == ReportMode.Word || ReportMode == ReportMode.Report)
			{
				PrintVariablesSimple();
				if (this.ReportMode == ReportMode.Report)
				{
				    // The preview file must sit in TempDir under the template's name with a .lbl
				    // extension: Template.lst becomes TempDir\Template.lbl.
				    string design = Path.ChangeExtension(DesignTemplate, ".lbl");
                    string file = Path.Combine(TempDir, Path.GetFileName(design));

                    if (File.Exists(file))
                        this.LL.Core.LlPreviewDisplay(file, this.TempDir, this.Handle);
				    else
				        MessageBox.Show(Resources.RS_DiePraesentationKannNichtErzeugtWerden);
				}
			}

			if (this.ReportMode == ReportMode.Designer)
			{
				this.LL.Core.LlDefineLayout(this.Handle, "Reader", LlProject.List, this.DesignTemplate);
			}

		    // Runs after every mode, so the engine has finished with the images before they are
		    // disposed.
		    foreach (var img in reportTable.SelectMany(a => a.NameWert.Where(element => element.Value is Bitmap)))
		    {
               ((Bitmap)img.Value).Dispose();  
		    }
           
        }
		private ReportMode ReportMode { get; set; }
		private void PrintTable()
		{
		    var data = from a in reportTable where a.IsVariable == false select a;

            // Counts the page calls made for the current row and is reset for each row.
            int abort = 0;
            for (int n = 0; n < data.Count(); n++)
            {
                var test = data.ElementAt(n);
                abort = 0;
                for (int i = 0; i < test.NameWert.Count; i++)
                {
                    this.LL.Fields.Add(test.NameWert.ElementAt(i).Key, test.NameWert.ElementAt(i).Value);
                }
                // Retries a row while LlPrintFields returns -998. First -998: abort 0, LlPrint,
                // abort becomes 1. Second: LlPrint, abort becomes 2. Third: abort > 1, so the loop
                // stops.
                while (this.LL.Core.LlPrintFields() == -998)
                {
                    if (abort > 1)
                        break;
                    this.LL.Core.LlPrint();
                    abort++;
                }
            }
		    var res = this.LL.Core.LlPrintFieldsEnd();
            // Only the last row's count decides this. If that row hit the retry limit,
            // LlPrintFieldsEnd is called only once.
            if (abort > 1)
            return;
            while (res == -998)
            {
                res = this.LL.Core.LlPrintFieldsEnd();
            }
		}

        void Viewer_ViewerButtonClicked(object sender, ViewerButtonClickedEventArgs e)
        {
            // Outside trial mode every viewer button works normally. Setting IsProcessed stops the
            // viewer from acting on the blocked buttons.
            if (!IsTrial) return;
            if (e.Action == LlViewerAction.Print|| e.Id == 16497 || e.Id == 16496 || e.Action == LlViewerAction.Email)
            {
                e.IsProcessed = true;
                MessageBox.Show(Resources.RS_InTestversionNichtVerfügbar);
            }
        }
		private bool StartLLWithPreviewWindow()
        {
            // Report mode previews on screen; every other mode exports.
            var printmode = this.ReportMode == ReportMode.Report ? LlPrintMode.Preview : LlPrintMode.Export;
            this.LL.IncrementalPreview = false;
			try
			{
                this.LL.Core.LlPrintStart(LlProject.List, this.DesignTemplate, printmode);
			}
			catch (LL_No_Printer_Exception)
			{
				MessageBox.Show(Resources.RS_NoPrinter);
				return false;
			}
            if(this.ReportMode == ReportMode.Report)
            {
                this.LL.ViewerButtonClicked += Viewer_ViewerButtonClicked;

                this.LL.ProjectParameters[LlProjectParameter.SAVE].Value = "OFF";
                this.LL.ProjectParameters[LlProjectParameter.PRINT].Value = "OFF";

                // The barcode save target is Projektname inside Dir.
                this.LL.ProjectParameters[LlProjectParameter.BARCODESAVE].Value = Path.Combine(this.Dir, this.Projektname);
                this.LL.Core.LlSetOption(LlOption.HelpAvailable, 0);


            }
            else
            {
                this.LL.Core.LlXSetParameter(LlExtensionType.Export, "Tiff", "Caption", this.Dir);
				// Projektname "Anlage" gives the TIFF file name "Anlage_Diagramm.tif".
				this.LL.Core.LlXSetParameter(LlExtensionType.Export, "Tiff", "Filename", this.Projektname + "_Diagramm.tif");
                this.LL.Core.LlXSetParameter(LlExtensionType.Export, "Html", "Caption", "Diagramm");
                this.LL.Core.LlXSetParameter(LlExtensionType.Export, "Html", "Filename", "_Diagramm.htm");
                this.LL.Core.LlXSetParameter(LlExtensionType.Export, "Pcx", "Caption", "ID_0");

                this.LL.Core.LlPrintSetOptionString(LlPrintOptionString.IssueRanges, "CPVSOL");
            }
		    return true;
		}

	    public void Dispose()
		{
			this.LL.Fields.Dispose();
			this.LL.Variables.Dispose();
			// Core is released before LL itself is disposed.
			this.LL.Core.Dispose();
			this.LL.Dispose();
		}



		/// <summary>
		/// Created in the constructor and released in Dispose.
		/// </summary>
		private ListLabel LL;
		/// <summary>
		/// Set only by StartReport; InitLL, PrintVariablesSimple and PrintTable read it, so they
		/// must run after it is set.
		/// </summary>
		private ReportTable reportTable;
	}
}
