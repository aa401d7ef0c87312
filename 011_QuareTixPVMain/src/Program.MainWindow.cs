using System.Windows.Forms;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.WorkflowManager;

namespace QuareTix.PV.Main
{
    internal static partial class Program
    {
        /// <summary>
        /// Hands help file and language to the native program part, opens a new project, builds the
        /// main window with the step bar, the project status and the message bar, shows the first page
        /// and runs the message loop until the window closes.
        /// </summary>
        static partial void RunMainWindow()
        {
            new PvsolWrapper().InitializeDll();

            ModelClass.NewProject();

            var form = new FormMain(PVDBViewLoader.GetConstraintManager());

            var buttonPanel = new UcBtnPanel { Dock = DockStyle.Fill };
            form.PnNavigation.Controls.Add(buttonPanel);

            var statusPanel = new StatusPanel(new TiefeSeitenanzeige()) { Dock = DockStyle.Fill };
            form.Pa_Projektstatus.Controls.Add(statusPanel);
            form.StatusObserver = statusPanel;

            var errorBar = new UcErrorBar { Dock = DockStyle.Fill };
            form.PanelMeldungen.Controls.Add(errorBar);
            ErrorController.Instance.ErrorBar = errorBar;

            // The presenter's navigation delegates are set here, before anything can navigate.
            var workflow = new WorkflowController { ButtonPanel = buttonPanel, MainPresenter = form.Presenter };
            workflow.ResetMainMethods(statusPanel);

            // The daily update check at start, once the window runs (it continues on the UI context).
            if (IniObj.Instance.Update.IsOnceADay && IniObj.Instance.Update.LastUpdate < System.DateTime.Today)
            {
                form.Shown += (sender, e) => new PVDBViewLoader()._UpdateProgramAndDB(true);
            }

            Application.Run(form);
        }
    }
}
