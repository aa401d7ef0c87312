using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.WorkflowManager;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Page with the registration data of the licence (the licence checker's answer, one line each).
    /// The main window reloads it after the licence manager dialog when it is the current page.
    /// </summary>
    public class UcRegistration : Page
    {
        private readonly ListBox _lines = new ListBox { Dock = DockStyle.Fill, Name = "lbRegistration" };

        public UcRegistration(string caption)
            : base(caption)
        {
            Name = nameof(UcRegistration);
            Controls.Add(_lines);
        }

        public override void LoadPage()
        {
            _lines.Items.Clear();
            foreach (var line in new KsViewLoader(ProgramInfo.DomainPv).GetRegInfo())
            {
                _lines.Items.Add(line);
            }
        }
    }
}
