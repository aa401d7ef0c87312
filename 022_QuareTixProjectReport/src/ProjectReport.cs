/*
 * A COM-visible class whose ShowPreview call shows a fixed message box.
 */
using System.Runtime.InteropServices;

namespace QuareTix.ProjectReport
{
    [ComVisible(true)]
    public class ProjectReport
    {

        public void ShowPreview()
        {
            // Modal: returns only after the user closes the box.
            System.Windows.Forms.MessageBox.Show("Testfensterchen.");            
        }

    }
}
