using System.Windows.Forms;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.Main.WorkflowManager
{
    /// <summary>
    /// Base of the workflow pages shown in the main window (one per navigation step). WorkflowSetting
    /// creates them with their caption; WorkflowController loads them (LoadPage) before the main window
    /// shows them; pages report changes of the project state through StatusInterface.
    /// </summary>
    public class Page : UserControl
    {
        public Page()
            : this(string.Empty)
        {
        }

        public Page(string caption)
        {
            Caption = caption;
            Text = caption;
        }

        public string Caption { get; }

        /// <summary>False while the page is being built: resize handlers then do nothing.</summary>
        public bool CanResize { get; set; }

        /// <summary>The status panel that shows the project state.</summary>
        public IUpdateStatus StatusInterface { get; set; }

        /// <summary>Fills the page from the current project; called each time the page is shown.</summary>
        public virtual void LoadPage()
        {
        }

        /// <summary>Tells the status panel that the project has changed.</summary>
        public void UpdateStatus()
        {
            StatusInterface?.UpdateStatus();
        }

        /// <summary>Binds the control's property anew: a binding of the same property is replaced.</summary>
        protected void SetOrResetDataBinding(Control control, Binding binding)
        {
            var old = control.DataBindings[binding.PropertyName];
            if (old != null)
            {
                control.DataBindings.Remove(old);
            }
            control.DataBindings.Add(binding);
        }
    }
}
