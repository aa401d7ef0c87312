// Stand-in for the combit List & Label 18 report engine: the option values PrintModule passes.
using System;

namespace combit.ListLabel18
{
    public enum LlLanguage { English, French, German, Italian, Polish, Spanish }

    [Flags]
    public enum LlDebug { Off = 0, Enabled = 1, LogToFile = 2 }

    public enum LlProject { List }

    public enum LlPrintMode { Export, Preview }

    public enum LlProjectParameter { BARCODESAVE, PRINT, SAVE }

    public enum LlExtensionType { Export }

    public enum LlOption { HelpAvailable }

    public enum LlPrintOptionString { IssueRanges }

    public enum LlViewerAction { Email, Print }

    /// <summary>The user cancelled a print job.</summary>
    public class LL_User_Aborted_Exception : Exception
    {
    }

    /// <summary>No printer is available for the print job.</summary>
    public class LL_No_Printer_Exception : Exception
    {
    }

    /// <summary>A button of the preview viewer was clicked; IsProcessed stops the viewer's own action.</summary>
    public class ViewerButtonClickedEventArgs : EventArgs
    {
        public LlViewerAction Action { get; set; }

        public int Id { get; set; }

        public bool IsProcessed { get; set; }
    }
}
