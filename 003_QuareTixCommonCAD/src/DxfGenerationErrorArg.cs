/*
 * Carries a numeric error code together with its message text.
 */
#region

using System.Windows.Forms;

#endregion

namespace QuareTix.Common.CAD {
    public class DxfGenerationErrorArg {
        public short errorCode;
        public string errorString;
    }
}
