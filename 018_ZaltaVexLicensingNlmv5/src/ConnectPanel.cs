/*
 * A wizard panel that lets the user pick a network license server, either from servers found by
 * discovery or by typing a host and port, and then connects to it. InitializePanel adds the Cancel
 * and Connect buttons, prefills the address and starts discovery. LoadPanel hooks the discoverer's
 * FoundServer and Finished events and fills the list, which UpdateServerList rebuilds on the UI
 * thread. A search's progress timer lives in SearchProgressBar.Tag, which the search, cancel,
 * finish, connect and dispose paths all read. HandleConnect starts an asynchronous connect, and
 * its ConnectCompleted callback either continues the form or re-enables Connect.
 */
namespace ZaltaVex.Licensing.Nlm.v5
{
    using ZaltaVex.Licensing.v5;
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Reflection;
    using System.Resources;
    using System.Security;
    using System.Security.Permissions;
    using System.Windows.Forms;

    public class ConnectPanel : SplitPanel
    {
        internal SkinnedPanel AddressPanel;
        internal ShadowLabel DescriptionLabel;
        internal ThemeLabel AddressLabel;
        internal ProgressBar SearchProgressBar;
        internal SkinnedButton SearchButton;
        internal ThemeLabel PortLabel;
        internal PromptMaskedEdit PortEdit;
        internal SkinnedPanel ServerListPanel;
        internal ListView ServerList;
        internal ColumnHeader AddressColumn;
        internal ColumnHeader PortColumn;
        internal TextBox AddressTextBox;
        internal ShadowLabel HeaderLabel;
        internal Button ConnectButton;

        public ConnectPanel(NetworkLicenseClientLimit limit) : base(limit)
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Builds the fixed layout: header and description labels on top, then the
        /// discovered-server list with the Search again button and progress bar, then the manual
        /// host and port fields. Both address fields share Address_TextChanged, so typing in either
        /// clears any list selection. The bar's Maximum of 60 with Step 1 means sixty timer ticks
        /// fill it.
        /// </summary>
        private void InitializeComponent()
        {
            this.HeaderLabel = new ShadowLabel();
            this.AddressPanel = new SkinnedPanel();
            this.AddressTextBox = new TextBox();
            this.PortEdit = new PromptMaskedEdit();
            this.PortLabel = new ThemeLabel();
            this.AddressLabel = new ThemeLabel();
            this.SearchProgressBar = new ProgressBar();
            this.SearchButton = new SkinnedButton();
            this.DescriptionLabel = new ShadowLabel();
            this.ServerListPanel = new SkinnedPanel();
            this.ServerList = new ListView();
            this.AddressColumn = new ColumnHeader();
            this.PortColumn = new ColumnHeader();
            this.BodyPanel.SuspendLayout();
            this.AddressPanel.SuspendLayout();
            this.ServerListPanel.SuspendLayout();
            this.SuspendLayout();
            this.SidePanel.Location = new Point(0, 0);
            this.SidePanel.Size = new Size(170, 0x1a5);
            this.BodyPanel.Controls.Add(this.ServerListPanel);
            this.BodyPanel.Controls.Add(this.AddressPanel);
            this.BodyPanel.Controls.Add(this.DescriptionLabel);
            this.BodyPanel.Controls.Add(this.HeaderLabel);
            this.BodyPanel.Location = new Point(170, 0);
            this.BodyPanel.Size = new Size(0x202, 0x1a5);
            this.HeaderLabel.Location = new Point(14, 0x10);
            this.HeaderLabel.Name = "protocolLabel";
            this.HeaderLabel.Size = new Size(0x1e2, 0x22);
            this.HeaderLabel.TabIndex = 1;
            this.HeaderLabel.Text = "NetworkLicenseClientText";
            this.AddressPanel.BackgroundImageLayout = ImageLayout.None;
            this.AddressPanel.Controls.Add(this.AddressTextBox);
            this.AddressPanel.Controls.Add(this.PortEdit);
            this.AddressPanel.Controls.Add(this.PortLabel);
            this.AddressPanel.Controls.Add(this.AddressLabel);
            this.AddressPanel.Location = new Point(13, 0x144);
            this.AddressPanel.Name = "connectPanel";
            this.AddressPanel.ShadowPanel = true;
            this.AddressPanel.Size = new Size(0x1e8, 0x53);
            this.AddressPanel.TabIndex = 0;
            this.AddressTextBox.Location = new Point(110, 15);
            this.AddressTextBox.Name = "hostTextBox";
            this.AddressTextBox.Size = new Size(0x16b, 0x17);
            this.AddressTextBox.TabIndex = 1;
            this.AddressTextBox.TextChanged += new EventHandler(this.Address_TextChanged);
            this.PortEdit.PromptChar = ' ';
            this.PortEdit.Location = new Point(110, 0x2b);
            this.PortEdit.Mask = "00009";
            this.PortEdit.Name = "portTextBox";
            this.PortEdit.Size = new Size(0x4b, 0x17);
            this.PortEdit.TabIndex = 3;
            this.PortEdit.TextChanged += new EventHandler(this.Address_TextChanged);
            this.PortLabel.AutoSize = true;
            this.PortLabel.Location = new Point(15, 0x2f);
            this.PortLabel.Name = "portLabel";
            this.PortLabel.Size = new Size(0x34, 15);
            this.PortLabel.TabIndex = 2;
            this.PortLabel.Text = "Port";
            this.AddressLabel.AutoSize = true;
            this.AddressLabel.Location = new Point(15, 0x11);
            this.AddressLabel.Name = "hostLabel";
            this.AddressLabel.Size = new Size(0x68, 15);
            this.AddressLabel.TabIndex = 0;
            this.AddressLabel.Text = "LicenseServerLabel";
            this.SearchProgressBar.BackColor = SystemColors.Control;
            this.SearchProgressBar.Location = new Point(0x60, 0x12);
            this.SearchProgressBar.Maximum = 60;
            this.SearchProgressBar.Name = "progressBar";
            this.SearchProgressBar.Size = new Size(0x179, 0x12);
            this.SearchProgressBar.Step = 1;
            this.SearchProgressBar.TabIndex = 5;
            this.SearchButton.Location = new Point(15, 15);
            this.SearchButton.Name = "searchagainButton";
            this.SearchButton.Size = new Size(0x4b, 0x19);
            this.SearchButton.TabIndex = 4;
            this.SearchButton.Text = "SearchagainButton";
            this.SearchButton.UseVisualStyleBackColor = true;
            this.SearchButton.Click += new EventHandler(this.SearchButton_Click);
            this.DescriptionLabel.Location = new Point(0x10, 50);
            this.DescriptionLabel.Name = "waitLabel";
            this.DescriptionLabel.Size = new Size(0x1e2, 0x67);
            this.DescriptionLabel.TabIndex = 1;
            this.DescriptionLabel.Text = "Searching for servers...";
            this.ServerListPanel.BackgroundImageLayout = ImageLayout.None;
            this.ServerListPanel.Controls.Add(this.ServerList);
            this.ServerListPanel.Controls.Add(this.SearchProgressBar);
            this.ServerListPanel.Controls.Add(this.SearchButton);
            this.ServerListPanel.Location = new Point(13, 0x9b);
            this.ServerListPanel.Name = "progressPanel";
            this.ServerListPanel.ShadowPanel = true;
            this.ServerListPanel.Size = new Size(0x1e8, 160);
            this.ServerListPanel.TabIndex = 2;
            this.ServerList.Columns.AddRange(new ColumnHeader[] { this.AddressColumn, this.PortColumn });
            this.ServerList.FullRowSelect = true;
            this.ServerList.HideSelection = false;
            this.ServerList.Location = new Point(15, 0x2e);
            this.ServerList.Name = "serverListView";
            this.ServerList.Size = new Size(0x1ca, 0x62);
            this.ServerList.TabIndex = 6;
            this.ServerList.UseCompatibleStateImageBehavior = false;
            this.ServerList.View = View.Details;
            this.AddressColumn.Text = "IPAddressHeader";
            this.AddressColumn.Width = 350;
            this.PortColumn.Text = "Port";
            base.AutoScaleDimensions = new SizeF(96f, 96f);
            this.Name = "ConnectPanel";
            this.BodyPanel.ResumeLayout(false);
            this.AddressPanel.ResumeLayout(false);
            this.AddressPanel.PerformLayout();
            this.ServerListPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Subscribes to discovery results before starting a discovery, then shows the wait text
        /// stamped with the context time. Host and port are refilled from the last successful
        /// address only while the host box is still empty, so earlier input is kept. Nothing
        /// happens when GetMonitor returns null.
        /// </summary>
        protected override void LoadPanel(SecureLicenseContext context)
        {
            base.LoadPanel(context);
            NetworkLicenseClientLimit limit = base.Limit as NetworkLicenseClientLimit;
            NetworkLicenseClientMonitor monitor = limit.GetMonitor(null);
            if (monitor != null)
            {
                monitor.Discoverer.FoundServer += new EventHandler<FoundServerEventArgs>(this.Discoverer_FoundServer);
                monitor.Discoverer.Finished += new EventHandler(this.Discoverer_Finished);
                monitor.Discoverer.Discover();
                this.DescriptionLabel.Text = SR.GetString("ConnectWaitFormat", new object[] { Utils.FormatTimeStamp(context.Now) });
                if ((limit.LastSuccessfulAddress != null) && (this.AddressTextBox.TextLength == 0))
                {
                    this.AddressTextBox.Text = limit.LastSuccessfulAddress.Host;
                    this.PortEdit.Text = limit.LastSuccessfulAddress.Port.ToString();
                }
                this.UpdateServerList();
            }
        }

        /// <summary>
        /// Cancel becomes the form's CancelButton, so Escape triggers it, and Connect becomes the
        /// AcceptButton, so Enter triggers it. Host and port are prefilled from the last successful
        /// connection, or only the port from ResolvedPort when there was none, before discovery
        /// starts and the list is filled from servers already known.
        /// </summary>
        protected override void InitializePanel()
        {
            Button button = base.AddBottomButton("CancelButton", 30);
            base.SuperForm.CancelButton = button;
            button.Click += new EventHandler(this.CancelButton_Click);
            this.ConnectButton = base.AddBottomButton("ConnectButton");
            base.SuperForm.AcceptButton = this.ConnectButton;
            this.ConnectButton.Click += new EventHandler(this.ConnectButton_Click);
            NetworkLicenseClientLimit limit = base.Limit as NetworkLicenseClientLimit;
            Uri lastSuccessfulAddress = limit.LastSuccessfulAddress;
            if (lastSuccessfulAddress != null)
            {
                this.AddressTextBox.Text = lastSuccessfulAddress.Host;
                this.PortEdit.Text = lastSuccessfulAddress.Port.ToString();
            }
            else
            {
                this.PortEdit.Text = limit.ResolvedPort.ToString();
            }
            NetworkLicenseClientMonitor monitor = limit.GetMonitor(null);
            if (monitor != null)
            {
                monitor.Discoverer.Discover();
                this.UpdateServerList();
            }
        }

        protected override void UpdateFromTheme()
        {
            base.UpdateFromTheme();
            Skin skin = base.SuperForm.Skin;
            this.HeaderLabel.BackColor = skin.FormBackColor;
            this.DescriptionLabel.BackColor = skin.FormBackColor;
        }

        /// <summary>
        /// Disposes the search timer parked in the progress bar's Tag before the base disposes the
        /// controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            Timer tag = this.SearchProgressBar.Tag as Timer;
            if (tag != null)
            {
                tag.Dispose();
                this.SearchProgressBar.Tag = null;
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The typed host and port are validated only when no discovered server is selected; a
        /// selected row supplies its own Uri from its Tag and skips the checks. Each failed check
        /// shows a message and returns with Connect still enabled.
        /// </summary>
        protected virtual void HandleConnect()
        {
            NetworkLicenseClientLimit limit = base.Limit as NetworkLicenseClientLimit;
            NetworkLicenseClientMonitor monitor = limit.GetMonitor(base.SuperForm.Context);
            string str = this.AddressTextBox.Text.Trim();
            string str2 = this.PortEdit.Text.Trim();
            int num = 0;
            if (this.ServerList.SelectedItems.Count == 0)
            {
                if (str.Length == 0)
                {
                    base.ShowMessageBox(SR.GetString("MissingHostNameMessage"), null, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                if (str2.Length == 0)
                {
                    string[] args = new string[] { SR.GetString("MissingPortNumberErrorMessage") };
                    base.ShowMessageBox(SR.GetString("ConnectionErrorFormat", args), null, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                if (!int.TryParse(str2, out num))
                {
                    string str3 = "ConnectionErrorFormat";
                    string[] textArray2 = new string[] { SR.GetString("InvalidPortNumberErrorMessage") };
                    base.ShowMessageBox(SR.GetString(str3, textArray2), null, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
            }
            // Connect stays disabled until ConnectCompleted re-enables it after a failed attempt,
            // so a second connect cannot start while one is pending.
            this.ConnectButton.Enabled = false;
            Uri uri = (this.ServerList.SelectedItems.Count > 0) ? (this.ServerList.SelectedItems[0].Tag as Uri) : Toolbox.MakeEndpointUri(str, num, NlmEndpointType.Monitor);
            monitor.ConnectAsync(uri, base.SuperForm.Context, new EventHandler(this.ConnectCompleted));
        }

        /// <summary>
        /// Starts a fresh discovery and a 1000 ms timer whose ticks step the progress bar, filling
        /// it after about sixty ticks. The timer is parked in SearchProgressBar.Tag so
        /// Discoverer_Finished, Cancel, ConnectCompleted and Dispose can find and stop it. Search
        /// again stays disabled until Discoverer_Finished runs.
        /// </summary>
        protected virtual void HandleSearch()
        {
            this.SearchButton.Enabled = false;
            NetworkLicenseClientLimit limit = base.Limit as NetworkLicenseClientLimit;
            NetworkLicenseClientMonitor monitor = limit.GetMonitor(base.SuperForm.Context);
            monitor.Discoverer.Discover();
            this.SearchProgressBar.Value = 0;
            Timer timer = new Timer();
            this.SearchProgressBar.Tag = timer;
            timer.Interval = 0x3e8;
            timer.Tick += new EventHandler(this.SearchTimer_Tick);
            timer.Start();
        }

        private void SearchButton_Click(object sender, EventArgs e)
        {
            this.HandleSearch();
        }

        /// <summary>
        /// Dropping the selection makes HandleConnect use the typed address instead of a discovered
        /// server.
        /// </summary>
        private void Address_TextChanged(object sender, EventArgs e)
        {
            this.ServerList.SelectedIndices.Clear();
        }

        /// <summary>
        /// Marshals to the UI thread first because discovery events can arrive on another thread,
        /// then rebuilds the rows from the discoverer's current servers.
        /// </summary>
        private void UpdateServerList()
        {
            if (base.InvokeRequired)
            {
                base.Invoke(new MethodInvoker(this.UpdateServerList));
                return;
            }
            NetworkLicenseClientLimit limit = base.Limit as NetworkLicenseClientLimit;
            NetworkLicenseClientMonitor monitor = limit.GetMonitor(null);
            if (monitor != null)
            {
                lock (this)
                {
                    // The selection is restored by position, not by server. With row 2 selected
                    // and only two rows after the rebuild, index 2 is out of range and row 0 is
                    // selected instead; an empty list leaves nothing selected.
                    int num = -1;
                    if (this.ServerList.SelectedItems.Count > 0)
                    {
                        num = this.ServerList.SelectedItems[0].Index;
                    }
                    this.ServerList.Items.Clear();
                    using (IEnumerator<Uri> enumerator = monitor.Discoverer.Servers.GetEnumerator())
                    {
                        while (enumerator.MoveNext())
                        {
                            Uri current = enumerator.Current;
                            // Each row shows host and port and carries the full Uri in Tag, which
                            // HandleConnect passes on unchanged.
                            ListViewItem item = new ListViewItem(current.Host);
                            item.SubItems.Add(current.Port.ToString());
                            item.Tag = current;
                            this.ServerList.Items.Add(item);
                        }
                    }
                    if ((num != -1) && (this.ServerList.Items.Count > num))
                    {
                        this.ServerList.Items[num].Selected = true;
                    }
                    else if (this.ServerList.Items.Count > 0)
                    {
                        this.ServerList.Items[0].Selected = true;
                    }
                }
            }
        }

        /// <summary>
        /// Re-invokes itself on the UI thread when called from elsewhere, and returns quietly if
        /// the panel is disposed during that call.
        /// </summary>
        private void Discoverer_Finished(object sender, EventArgs e)
        {
            if (base.InvokeRequired && !base.IsDisposed)
            {
                try
                {
                    base.Invoke(new EventHandler(this.Discoverer_Finished), new object[] { sender, e });
                }
                catch (ObjectDisposedException)
                {
                    return;
                }
            }
            else
            {
                this.SearchButton.Enabled = true;
                this.SearchProgressBar.Value = 0;
                // Only HandleSearch puts a timer in Tag, so without one the method returns before
                // the no-servers warning.
                Timer tag = this.SearchProgressBar.Tag as Timer;
                if (tag == null)
                {
                    return;
                }
                tag.Stop();
                if (this.ServerList.Items.Count == 0)
                {
                    base.ShowMessageBox("ConnectNoServersMessage", "ConnectNoServersTitle", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>
        /// Success requires the sender to be an AsyncValidationRequest whose Status is Finish; the
        /// timer is then stopped and the form continues. Any other outcome shows an error.
        /// </summary>
        private void ConnectCompleted(object sender, EventArgs e)
        {
            AsyncValidationRequest request = sender as AsyncValidationRequest;
            if ((request != null) && (request.Status == ValidationResult.Finish))
            {
                Timer tag = this.SearchProgressBar.Tag as Timer;
                if (tag != null)
                {
                    tag.Stop();
                }
                base.Return(FormResult.Continue);
            }
            else
            {
                base.ShowMessageBox("NetworkLicenseClientError", null, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                // Re-enabling goes through Invoke because this callback is not known to run on the
                // UI thread.
                if (base.IsHandleCreated)
                {
                    base.Invoke(new MethodInvoker(this.EnableConnectButton));
                }
                else
                {
                    this.ConnectButton.Enabled = false;
                }
            }
        }

        private void Discoverer_FoundServer(object sender, FoundServerEventArgs e)
        {
            this.UpdateServerList();
        }

        /// <summary>
        /// Stops and detaches the search timer, so a later Discoverer_Finished finds no timer, then
        /// cancels the form.
        /// </summary>
        private void CancelButton_Click(object sender, EventArgs e)
        {
            Timer tag = this.SearchProgressBar.Tag as Timer;
            if (tag != null)
            {
                tag.Stop();
                this.SearchProgressBar.Tag = null;
            }
            base.Return(FormResult.Cancel);
        }

        private void ConnectButton_Click(object sender, EventArgs e)
        {
            this.HandleConnect();
        }

        /// <summary>
        /// Each tick advances the bar by its Step of 1 on the UI thread.
        /// </summary>
        private void SearchTimer_Tick(object sender, EventArgs e)
        {
            base.Invoke(new MethodInvoker(this.SearchProgressBar.PerformStep));
        }

        private void EnableConnectButton()
        {
            this.ConnectButton.Enabled = true;
        }
    }
}
