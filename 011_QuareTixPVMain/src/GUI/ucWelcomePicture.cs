/*
 * The welcome page. LoadPage shows the welcome picture when its file exists, lists the recent
 * projects and shows the current notices. The two buttons and a double-click on a recent project
 * only invoke the delegates set by the host; an unset delegate does nothing.
 */
using System;
using System.IO;
using System.Windows.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.WorkflowManager;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// The welcome page (first step): new project, open project, the recently used projects
    /// (IniObj.RecentProjects) and the notices of the last project load (StartPageViewModel).
    /// </summary>
    public partial class ucWelcomePicture : Page
    {
        public ucWelcomePicture(string caption)
            : base(caption)
        {
            InitializeComponent();
            // The notices refresh on every Changed event of the view model, even before the page
            // is loaded.
            StartPageViewModel.GetInstance().Changed += (s, e) => ShowNotifications();
        }

        public OpenFixProjectEvent OpenFixProject { private get; set; }

        public OpenProjectEvent OpenProject { private get; set; }

        public NewProjectEvent NewProject { private get; set; }

        public override void LoadPage()
        {
            // If the file is missing, the picture box keeps whatever image it already had.
            if (File.Exists(ConfigInfo.ImageWelcomePagePath))
            {
                pictureBoxWelcome.ImageLocation = ConfigInfo.ImageWelcomePagePath;
            }

            // Clearing first keeps repeated loads from duplicating entries.
            listBoxRecentProjects.Items.Clear();
            foreach (var project in IniObj.Instance.RecentProjects)
            {
                listBoxRecentProjects.Items.Add(project);
            }
            ShowNotifications();
        }

        private void ShowNotifications()
        {
            var model = StartPageViewModel.GetInstance();
            listBoxNotifications.Items.Clear();
            foreach (var notice in model.Notifications)
            {
                listBoxNotifications.Items.Add(notice);
            }
            // The notice list is hidden when it has no entries.
            listBoxNotifications.Visible = listBoxNotifications.Items.Count > 0;
        }

        private void btnNewProject_Click(object sender, EventArgs e)
        {
            NewProject?.Invoke();
        }

        private void btnOpenProject_Click(object sender, EventArgs e)
        {
            OpenProject?.Invoke();
        }

        private void listBoxRecentProjects_DoubleClick(object sender, EventArgs e)
        {
            // With no selection, or a non-string item, nothing is opened.
            if (listBoxRecentProjects.SelectedItem is string fileName)
            {
                OpenFixProject?.Invoke(fileName);
            }
        }
    }
}
