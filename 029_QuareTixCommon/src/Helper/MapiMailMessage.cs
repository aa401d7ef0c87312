using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;

namespace QuareTix.Common.Helper
{
    /// <summary>
    /// A mail that the user sends with the desktop's mail program: ShowDialog opens a new message
    /// there with recipients, subject and body filled in (a mailto: link), for the user to check
    /// and send.
    /// </summary>
    public class MapiMailMessage
    {
        private readonly string _subject;
        private readonly string _body;

        public MapiMailMessage(string subject, string body)
        {
            _subject = subject;
            _body = body;
            Recipients = new List<string>();
        }

        /// <summary>Mail addresses the message goes to.</summary>
        public List<string> Recipients { get; private set; }

        /// <summary>The mailto: link that ShowDialog opens.</summary>
        public string ToMailtoUri()
        {
            string to = string.Join(",", Recipients.Where(r => !string.IsNullOrEmpty(r)).Select(Uri.EscapeDataString));
            return string.Format("mailto:{0}?subject={1}&body={2}", to,
                Uri.EscapeDataString(_subject ?? string.Empty), Uri.EscapeDataString(_body ?? string.Empty));
        }

        public void ShowDialog()
        {
            Process.Start(new ProcessStartInfo(ToMailtoUri()) { UseShellExecute = true });
        }
    }
}
