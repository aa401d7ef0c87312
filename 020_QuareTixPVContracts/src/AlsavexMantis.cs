/*
 * Builds a bug report from a caught exception and sends it to a remote issue tracker through the
 * generated SOAP client held in _mantis. The constructor puts the exception text, culture,
 * application and runtime details, selected loaded assemblies and an optional context into
 * Description, and uses the exception message as Summary; both can still be changed before
 * sending. ReportIssue submits them with the credentials, reporter and project from Settings,
 * stores the returned id in IssueId and returns it. AddAttachment, GetIssue and DeleteIssue act on
 * an issue id passed in, such as the one ReportIssue returned.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using QuareTix.PV.Contracts.MantisConnectService;
using QuareTix.PV.Contracts.Properties;

namespace QuareTix.PV.Contracts
{
    public class AlsavexMantis
    {
        /// <summary>
        /// One client, built from the MantisEndpoint binding and address, serves every service call
        /// this object makes.
        /// </summary>
        readonly MantisConnectPortTypeClient _mantis = new MantisConnectPortTypeClient(MantisEndpoint.CreateBinding(), MantisEndpoint.Address);

        /// <summary>
        /// e must not be null, because e.Message is read at the end.
        /// </summary>
        public AlsavexMantis(Exception e, string context)
        {
            OperatingSystem os = Environment.OSVersion;

            var content = new StringBuilder();
            content.AppendFormat("CurrentCulture: {0}\n", System.Threading.Thread.CurrentThread.CurrentCulture);
            content.AppendFormat("Exception: {0}\n", e);
            // ExternalException subclasses such as COMException and Win32Exception carry a native
            // error code, so it is added as its own line.
            if (e is ExternalException)
                content.AppendFormat("ErrorCode: {0}\n", ((ExternalException)e).ErrorCode);

            // GetEntryAssembly returns null when the process was not started from a managed entry
            // point, so the assembly containing this class is used instead.
            Assembly asm = Assembly.GetEntryAssembly() ?? Assembly.GetExecutingAssembly();
            content.AppendFormat("Application: {0}\n" +
                                       "Assembly:{1}\n" +
                                       "Environment:{2}\n" +
                                       "Local Time:{3}\n Operating System: {4} {5}\n" +
                                       "Processor Count:{6}\n" +
                                       "HasShutdownStarted: {7}\n\n",
                                       asm.GetName(), asm.GetName().Version, Environment.Version, DateTime.Now.ToString("yyyyMMdd HH:mm:ss"),
                                        os.Platform, os.VersionString, Environment.ProcessorCount, Environment.HasShutdownStarted ? "true" : "false");

            Assembly[] loadedAssemblies = AppDomain.CurrentDomain.GetAssemblies();
            // Only assemblies whose full name starts with the "EPlus" literal are listed, compared
            // case-sensitively.
            foreach (Assembly ass in loadedAssemblies.Where(c => c.FullName.StartsWith("EPlus")))
            {
                content.AppendFormat("Loaded Assembly: {0} {1}\n", ass.GetName().Name, ass.GetName().Version);
            }

            if (!String.IsNullOrEmpty(context))
                content.AppendFormat("Log Context: {0}\n", context);

            Description = content.ToString();
            Summary = e.Message;
        }

        #region Public Properties

        public string AttachmentText { get; set; }

        public string Description { get; set; }

        /// <summary>
        /// Set only by ReportIssue, and null until then or after a failed add.
        /// </summary>
        public string IssueId { get; private set; }

        public string Summary { get; set; }

        #endregion Public Properties

        #region Public Mehtods

        /// <summary>
        /// The file is uploaded as a whole, named by the text after the last slash or backslash and
        /// typed by the text after the last dot. For example, C:\logs\run.2.log gives the name
        /// run.2.log and the type log. A path with no dot passes the whole path as the type.
        /// </summary>
        public void AddAttachment(string attachmentPath, string addIssueId)
        {
            byte[] data;
            try
            {
                using (FileStream fs = new FileStream(attachmentPath, FileMode.Open, FileAccess.Read))
                {
                    data = new byte[fs.Length];
                    fs.Read(data, 0, Convert.ToInt32(fs.Length));

                    string[] afterDotParts = attachmentPath.Split('.');
                    string afterDot = afterDotParts[afterDotParts.Length - 1];
                    string[] afterBackslashParts = attachmentPath.Split('\\', '/');
                    string afterBackslash = afterBackslashParts[afterBackslashParts.Length - 1];

                    _mantis.mc_issue_attachment_add(Settings.Default.MantisUserLogin, Settings.Default.MantisUserPW, addIssueId, afterBackslash, afterDot, data);
                }
            }
            catch
            {
                // Any exception while opening, reading or uploading leads here, and a small UTF-8
                // text attachment naming the path is sent instead. Errors from that second upload
                // are swallowed, so this method does not throw.
                data = System.Text.Encoding.UTF8.GetBytes(String.Format("Tried to attach {0} but file was not found", attachmentPath));
                try
                {
                    _mantis.mc_issue_attachment_add(Settings.Default.MantisUserLogin, Settings.Default.MantisUserPW, addIssueId, "Fehlerhafter Attachment Pfad", "txt", data);
                }
                catch (Exception)
                {
                    //keine Fehlerbehandlung , wenn dann liegts am Netzwerk
                }
            }
        }

        /// <summary>
        /// Exceptions from the service pass to the caller, and its bool result is ignored.
        /// </summary>
        public void DeleteIssue(string issueId)
        {
            _mantis.mc_issue_delete(Settings.Default.MantisUserLogin, Settings.Default.MantisUserPW, issueId);
        }

        public IssueData GetIssue(string issueId)
        {
            IssueData issue = _mantis.mc_issue_get(Settings.Default.MantisUserLogin, Settings.Default.MantisUserPW, issueId);
            return issue;
        }

        /// <summary>
        /// The severity is the seventh entry from mc_enum_severities. That lookup happens outside
        /// the try, so a shorter list throws instead of returning null.
        /// </summary>
        public string ReportIssue()
        {
            var accountData = new AccountData { id = Settings.Default.MantisUserID };
            // A single empty ObjectRef instance is shared by several fields.
            var emptyRef = new ObjectRef();

            var issue = new IssueData
                            {
                                category = String.Empty,
                                priority = emptyRef,
                                severity = _mantis.mc_enum_severities(Settings.Default.MantisUserLogin, Settings.Default.MantisUserPW)[6],
                                status = emptyRef,
                                resolution = emptyRef,
                                reproducibility = emptyRef,
                                projection = emptyRef,
                                eta = emptyRef,
                                view_state = emptyRef,
                                version = null,
                                id = String.Empty,
                                project = new ObjectRef()
                            };
            issue.project.id = Settings.Default.MantisProjektID;
            issue.reporter = accountData;
            issue.summary = Summary;
            issue.description = Description;

            try
            {
                IssueId = _mantis.mc_issue_add(Settings.Default.MantisUserLogin, Settings.Default.MantisUserPW, issue);
            }
            catch (Exception)
            {
                // Any failure of the add clears an id stored by an earlier call.
                IssueId = null;
            }

            return IssueId;
        }
        #endregion Public Mehtods
    }
}
