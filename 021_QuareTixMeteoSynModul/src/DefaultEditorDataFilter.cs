/*
 * Converts between the number -999 held by the owner and the text "default" shown in an
 * Infragistics editor, marking every conversion as handled.
 */
using Infragistics.Win;

namespace QuareTix.MeteoSynModul
{
    public class DefaultEditorDataFilter : IEditorDataFilter
    {
        public object Convert(EditorDataFilterConvertArgs conversionArgs)
        {
            var c = conversionArgs.Direction;
            // Editor to owner: "default" becomes -999, and any other value passes through
            // unchanged.
            if (c == ConversionDirection.EditorToOwner)
            {
                conversionArgs.Handled = true;
                if (conversionArgs.Value != null && conversionArgs.Value.ToString() == "default")
                    return -999;
                return conversionArgs.Value;
            }
            conversionArgs.Handled = true;
            object result;
            try
            {
                var converted2double = System.Convert.ToDouble(conversionArgs.Value);
                // CompareTo(-998) < 1 means value <= -998, so -999 shows as "default" while -997.5
                // stays numeric. Values that fail conversion are returned as they are.
                if (converted2double.CompareTo(-998) < 1)
                {
                    result = "default";
                }
                else
                {
                    result = converted2double;
                }
            }
            catch (System.Exception)
            {
                result = conversionArgs.Value;
            }
            return result;
        }
    }
}
