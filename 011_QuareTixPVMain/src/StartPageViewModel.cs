using System;
using System.Collections.Generic;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main
{
    /// <summary>
    /// State of the welcome page that project loading reports to: the start panel is collapsed once
    /// a project is loaded, and the notices of the last load (missing files, older project format)
    /// are kept for the page to show.
    /// </summary>
    public class StartPageViewModel
    {
        private static StartPageViewModel _instance;

        private StartPageViewModel()
        {
            IsStartExpanded = true;
            Notifications = new List<string>();
        }

        public event EventHandler Changed;

        public bool IsStartExpanded { get; private set; }

        public bool IsOldProjectFormat { get; private set; }

        public List<string> Notifications { get; }

        public static StartPageViewModel GetInstance()
        {
            return _instance ?? (_instance = new StartPageViewModel());
        }

        public void CollapseStartExpander()
        {
            IsStartExpanded = false;
            OnChanged();
        }

        /// <summary>Starts the notices of a new load: those of the previous load are dropped.</summary>
        public void AddNotification()
        {
            Notifications.Clear();
            IsOldProjectFormat = false;
            OnChanged();
        }

        public void FileNotExistsMessage(string fileName)
        {
            Notifications.Add(string.Format(Resources.RS_Datei_nicht_gefunden, fileName));
            OnChanged();
        }

        public void SetOldProjectFormat(bool isOld)
        {
            IsOldProjectFormat = isOld;
            OnChanged();
        }

        private void OnChanged()
        {
            Changed?.Invoke(this, EventArgs.Empty);
        }
    }
}
