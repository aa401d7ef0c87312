namespace QuareTix.PV.Main.GUI
{
    partial class ucWelcomePicture
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucWelcomePicture));
            this.pictureBoxWelcome = new System.Windows.Forms.PictureBox();
            this.btnNewProject = new System.Windows.Forms.Button();
            this.btnOpenProject = new System.Windows.Forms.Button();
            this.labelRecentProjects = new System.Windows.Forms.Label();
            this.listBoxRecentProjects = new System.Windows.Forms.ListBox();
            this.listBoxNotifications = new System.Windows.Forms.ListBox();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxWelcome)).BeginInit();
            this.SuspendLayout();
            resources.ApplyResources(this.pictureBoxWelcome, "pictureBoxWelcome");
            this.pictureBoxWelcome.Name = "pictureBoxWelcome";
            this.pictureBoxWelcome.TabStop = false;
            resources.ApplyResources(this.btnNewProject, "btnNewProject");
            this.btnNewProject.Name = "btnNewProject";
            this.btnNewProject.Click += new System.EventHandler(this.btnNewProject_Click);
            resources.ApplyResources(this.btnOpenProject, "btnOpenProject");
            this.btnOpenProject.Name = "btnOpenProject";
            this.btnOpenProject.Click += new System.EventHandler(this.btnOpenProject_Click);
            resources.ApplyResources(this.labelRecentProjects, "labelRecentProjects");
            this.labelRecentProjects.Name = "labelRecentProjects";
            resources.ApplyResources(this.listBoxRecentProjects, "listBoxRecentProjects");
            this.listBoxRecentProjects.Name = "listBoxRecentProjects";
            this.listBoxRecentProjects.DoubleClick += new System.EventHandler(this.listBoxRecentProjects_DoubleClick);
            resources.ApplyResources(this.listBoxNotifications, "listBoxNotifications");
            this.listBoxNotifications.Name = "listBoxNotifications";
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.listBoxNotifications);
            this.Controls.Add(this.listBoxRecentProjects);
            this.Controls.Add(this.labelRecentProjects);
            this.Controls.Add(this.btnOpenProject);
            this.Controls.Add(this.btnNewProject);
            this.Controls.Add(this.pictureBoxWelcome);
            this.Name = "ucWelcomePicture";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxWelcome)).EndInit();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.PictureBox pictureBoxWelcome;
        private System.Windows.Forms.Button btnNewProject;
        private System.Windows.Forms.Button btnOpenProject;
        private System.Windows.Forms.Label labelRecentProjects;
        private System.Windows.Forms.ListBox listBoxRecentProjects;
        private System.Windows.Forms.ListBox listBoxNotifications;
    }
}
