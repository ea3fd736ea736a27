/*
 * A WPF window that manages the cytelor service over a duplex NetTcp WCF connection. The
 * constructor wires the shared callback's events and opens a UDP announcement listener.
 * Window_Loaded restores the saved geometry, binds the list and calls CreateClientService, which
 * builds a client, probes it with a Subscribe/Unsubscribe round trip and, on success, subscribes
 * and loads configurations on a pool thread. The Service field is replaced on reconnect, on a
 * channel fault and on an online announcement. The bound collection is a local working copy that
 * reaches the service only through Save or Import, and background work goes through SafetyNet and
 * the Dispatcher.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.ServiceModel;
using System.Threading.Tasks;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Threading;
using Microsoft.Win32;
using cytelor.ManagementContract;
using System.ServiceModel.Discovery;
using System.Collections.ObjectModel;
using cytelor.Server.ManagementWindow;

namespace cytelor.Server.Manager
{
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow : Window
    {
        /// <summary>
        /// Current proxy to the management service; it is replaced rather than reused by
        /// InstantiateService, and set to null when an offline announcement arrives.
        /// </summary>
        private ManagementServiceClient Service;
        /// <summary>
        /// One callback instance is shared by every client the window creates, so its event
        /// handlers only need attaching once, in the constructor.
        /// </summary>
        private ManagementServiceCallback callback;
        /// <summary>
        /// Binary semaphore that serializes LoadConfigurations, so two reloads cannot interleave
        /// their Clear and Add steps on the collection.
        /// </summary>
        private Semaphore loadingSem = new Semaphore(1, 1);

        public MainWindow()
        {
            InitializeComponent();

            callback = new ManagementServiceCallback();
            callback.LoggedEvent += callback_Logged;
            callback.StatusChangedEvent += callback_StatusChangedEvent;

            // Announcements let the window react when the service comes online or goes offline,
            // not only when a call fails.
            serviceAnnouncement = new AnnouncementService();
            serviceAnnouncement.OnlineAnnouncementReceived += serviceAnnouncement_OnlineAnnouncementReceived;
            serviceAnnouncement.OfflineAnnouncementReceived += serviceAnnouncement_OfflineAnnouncementReceived;
            OpenAnnoucementsService();
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            //Size is zero unless the window was positioned...
            var pos = cytelor.Server.ManagementWindow.Properties.Settings.Default.WindowXY;
            var size = cytelor.Server.ManagementWindow.Properties.Settings.Default.WindowWH;

            // A zero coordinate is treated as unset and keeps the XAML default, so a window saved
            // exactly at X=0 also reopens at the default X.
            if(pos.X != 0)
                this.Left = pos.X;
            if (pos.Y != 0)
                this.Top = pos.Y;

            if (size.Width != 0)
                this.Width = size.Width;
            if (size.Height != 0)
                this.Height = size.Height;
            
            // Binding happens before connecting, so items that LoadConfigurations adds appear in
            // the list.
            cytelorConfigs.ItemsSource = collection;

            CreateClientService();
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            //Save Window State
            var pos = new System.Drawing.Point((int)this.Left, (int)this.Top);
            // The casts truncate the double layout values; for example, a width of 800.75 is saved
            // as 800.
            var size = new System.Drawing.Size((int)this.Width, (int)this.Height);
            cytelor.Server.ManagementWindow.Properties.Settings.Default.WindowXY = pos;
            cytelor.Server.ManagementWindow.Properties.Settings.Default.WindowWH = size;

            // Save persists the user-scoped values so that Window_Loaded can read them at the next
            // start.
            cytelor.Server.ManagementWindow.Properties.Settings.Default.Save();
        }

        //Logging
        private void LogMessage(string message, string error = "")
        {
            // LogMessage is called from WCF callback threads and from background tasks, so the
            // TextBox is touched only through the dispatcher, and Invoke waits until the text has
            // been appended.
            this.Dispatcher.Invoke(
                new Action(() =>
                {
                    // Checked before appending: auto-scroll happens only if the caret sat at or
                    // after the start of the last line, so a user reading earlier output stays in
                    // place. With no newline yet, LastIndexOf returns -1 and the check is true.
                    var caretOnLastLine = (txtDebug.SelectionStart >= txtDebug.Text.LastIndexOf(Environment.NewLine));
                    try
                    {
                        //Return Carriage
                        if(txtDebug.Text.Length > 0)
                            txtDebug.AppendText(Environment.NewLine);

                        txtDebug.AppendText("[" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:sssf") + "] " + message + error);
                    }
                    catch (OutOfMemoryException)
                    {
                        // If appending runs out of memory, the whole log is replaced by just the
                        // new entry, and earlier lines are discarded.
                        txtDebug.Text = "[" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:sssf") + "] " + message + error;
                    }

                    if (caretOnLastLine)
                    {
                        txtDebug.ScrollToEnd();
                        txtDebug.SelectionLength = 0;
                        // Moving the caret to the end keeps caretOnLastLine true for the next
                        // message, so the log keeps following new output.
                        txtDebug.SelectionStart = txtDebug.Text.Length;
                    }
                })
            );
        }

        /// <summary>
        /// Builds a fresh client and probes it. The failure path disables the grid through
        /// BeginInvoke, so it does not depend on which thread called this method.
        /// </summary>
        private void CreateClientService()
        {
            InstantiateService();

            Action OnSuccess = () =>
            {
                LogMessage("Connected to service", "");
                // The probe in ConnectionWorks ends with Unsubscribe, so a second Subscribe is
                // needed to keep receiving Log and StatusChanged callbacks.
                Service.Subscribe();
                // Loading runs on a pool thread because LoadConfigurations blocks, both on the
                // service result and on Dispatcher.Invoke.
                Task.Factory.StartNew(() => LoadConfigurations());
            };

            Action OnFail = () =>
            {
                LogMessage("Could not communicate with cytelor service", "");
                this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    ControlPanelGrid.IsEnabled = false;
                }));
            };

            if (ConnectionWorks())
                OnSuccess();
            else
                OnFail();
        }

        /// <summary>
        /// The optional ipaddress goes to WCFUris.ManagementServiceURI to build the endpoint
        /// address; every caller in this window passes the default null.
        /// </summary>
        public void InstantiateService(string ipaddress = null)
        {
            NetTcpBinding binding = new NetTcpBinding();
            // All four binding timeouts are ten hours, so the binding itself rarely ends a call or
            // an idle session.
            var longTime = new TimeSpan(10, 0, 0);
            binding.OpenTimeout = longTime;
            binding.CloseTimeout = longTime;
            binding.SendTimeout = longTime;
            binding.ReceiveTimeout = longTime;
            // Transport and message security are both off, and the client sends no credentials.
            binding.Security.Mode = SecurityMode.None;
            binding.Security.Message.ClientCredentialType = MessageCredentialType.None;

            EndpointAddress address = new EndpointAddress(WCFUris.ManagementServiceURI(ipaddress));
            if (Service != null)
            {
                // Detaching first keeps the old factory's Faulted event from starting another
                // CreateClientService while the client is being replaced.
                Service.ChannelFactory.Faulted -= ChannelFactory_Faulted;
                Action Unsubscribe = () =>
                {
                    try
                    {
                        Service.Unsubscribe();
                    }
                    catch { ;}
                };

                // The unsubscribe on the old client runs through the Wait extension with 2 and
                // false. Any exception inside it is swallowed, so an unreachable old client does
                // not stop a new one from being built.
                Unsubscribe.Wait(2, false);
            }

            // A new InstanceContext wraps the same callback object, so callbacks from the new
            // channel reach the existing handlers.
            Service = new ManagementServiceClient(new InstanceContext(callback), binding, address);
            Service.ChannelFactory.Faulted += ChannelFactory_Faulted;
        }


        /// <summary>
        /// Returns true only when Wait on the Subscribe/Unsubscribe probe returns true; a
        /// TimeoutException is logged and yields false.
        /// </summary>
        public bool ConnectionWorks()
        {
            Func<bool> connectionTest = () => 
            {
                try
                {
                    Service.Subscribe();
                    return Service.Unsubscribe();
                }
                catch (Exception ex)
                {
                    // Failures are logged here and then rethrown, so the surrounding code decides
                    // the result.
                    LogMessage("Could not connect: " + ex.ToString(), "");
                    throw;
                }
            };

            try
            {
                if(connectionTest.Wait(5, true))
                    return true;
            }
            catch (TimeoutException)
            {
                LogMessage("Timeout expired for connection test.", "");
            }

            return false;
        }

        /// <summary>
        /// A faulted WCF channel factory cannot be reused, so a new client is built and probed.
        /// </summary>
        void ChannelFactory_Faulted(object sender, EventArgs e)
        {
            CreateClientService();
        }

        private AnnouncementService serviceAnnouncement;
        private ServiceHost serviceAnnouncementHost;

        private void OpenAnnoucementsService()
        {
            // The host wraps the AnnouncementService instance, so announcements arrive through the
            // events wired in the constructor.
            serviceAnnouncementHost = new ServiceHost(serviceAnnouncement);
            serviceAnnouncementHost.AddServiceEndpoint(new UdpAnnouncementEndpoint());
            serviceAnnouncementHost.Open();
        }

        void serviceAnnouncement_OfflineAnnouncementReceived(object sender, AnnouncementEventArgs e)
        {
            var address = e.EndpointDiscoveryMetadata.Address.Uri.ToString();
            // Only the management endpoint counts; an address such as .../ManagementService/mex
            // contains both strings and is ignored.
            if (address.Contains("ManagementService") && !address.Contains("mex"))
            {
                ControlPanelGrid.IsEnabled = false;
                // Close is tried only on an open channel and its exceptions are swallowed; the
                // field is cleared in either case.
                if (Service.State == CommunicationState.Opened)
                {
                    try
                    {
                        Service.Close();
                    }
                    catch { ;}
                }

                Service = null;
            }
        }

        void serviceAnnouncement_OnlineAnnouncementReceived(object sender, AnnouncementEventArgs e)
        {
            var address = e.EndpointDiscoveryMetadata.Address.Uri.ToString();
            if (address.Contains("ManagementService") && !address.Contains("mex"))
            {
                ControlPanelGrid.IsEnabled = true;
                // Controls are enabled first; CreateClientService disables them again if the probe
                // fails.
                CreateClientService();
            }
        }

        private void LoadConfigurations()
        {
            try
            {
                // Waiting inside the try means the finally block releases the slot on every exit,
                // including when the service call throws.
                loadingSem.WaitOne();

                this.Dispatcher.Invoke(new Action(() =>
                {
                    // The list is cleared before fetching, so it stays empty if the call fails.
                    collection.Clear();
                }));

               // SafetyNet rebuilds the client first if it is not open, and Result blocks this
               // background thread until the configurations arrive.
               List<SQLConfig> configs = SafetyNet(this.Service).GetSqlConfigurations().Result;
                foreach (var itm in configs)
                {
                    // Each item is added through the dispatcher because the ObservableCollection
                    // is bound to the list and WPF requires such changes on the UI thread.
                    this.Dispatcher.Invoke(new Action(() =>
                    {
                        collection.Add(itm);
                    }));
                }

                this.Dispatcher.Invoke(new Action(() =>
                {
                    // Controls are enabled again only after a successful load, and the first item
                    // is selected so that the detail fields show an entry.
                    ControlPanelGrid.IsEnabled = true;
                    //Select the first item
                    cytelorConfigs.SelectedIndex = 0;
                }));

                LogMessage("Configurations Loaded.", "");
            }
            finally
            {
                loadingSem.Release();
            }
        }

        /// <summary>
        /// When the given client is not open, it rebuilds and probes through CreateClientService.
        /// It then returns the Service field, which may be the new client rather than the argument.
        /// </summary>
        private ManagementServiceClient SafetyNet(ManagementServiceClient client)
        {
            if(client.State != CommunicationState.Opened)
                CreateClientService();

            return this.Service;
        }

        /// <summary>
        /// Local working copy of the configurations: edits, New and Delete change only this list
        /// until Save, or a failed Import, sends it to the service.
        /// </summary>
        ObservableCollection<SQLConfig> collection = new ObservableCollection<SQLConfig>();


        private void btnImport_Click(object sender, RoutedEventArgs e)
        {
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.DefaultExt = ".xml";
            dlg.CheckFileExists = true;
            dlg.CheckPathExists = true;
            dlg.Filter = "XML | *.xml";
            dlg.Multiselect = false;

            if (dlg.ShowDialog() == true)
            {
                try
                {
                    // Deserialization runs on the UI thread inside the try, so an unreadable file
                    // is logged and nothing is sent.
                    var configs = Serializer.LoadXML<SQLConfig[]>(dlg.FileName);
                    // When the import succeeds, the OnlyOnFaulted step is cancelled, but the next
                    // step has no condition, so the reload always runs. The success message is
                    // attached to the reload step, so it is logged whenever the reload finishes
                    // without an exception.
                    Task.Factory.StartNew(() =>
                    {
                        SafetyNet(this.Service).SetSqlConfigurations(configs.ToList());
                    }
                    ).ContinueWith((x) =>
                    {
                        //Faulted
                        LogMessage("Configuration import failed", "");
                        // The local list, which still holds the configurations loaded before the
                        // import, is sent back to restore them.
                        SafetyNet(this.Service).SetSqlConfigurations(collection.ToList());
                    }, TaskContinuationOptions.OnlyOnFaulted)
                    .ContinueWith((x) =>
                    {
                        //Always
                        LoadConfigurations();
                    })
                    .ContinueWith((x) =>
                       {
                           LogMessage("Configuration Successfully imported", "");
                       }, TaskContinuationOptions.OnlyOnRanToCompletion);


                }
                catch (Exception ex)
                {
                    LogMessage(ex.ToString(), "");
                }
            }
        }

        private void btnExport_Click(object sender, RoutedEventArgs e)
        {
            SaveFileDialog dlg = new SaveFileDialog();
            dlg.AddExtension = true;
            dlg.DefaultExt = ".xml";
            dlg.CreatePrompt = true;
            dlg.Filter = "XML | *.xml";
            dlg.ValidateNames = true;


            if (dlg.ShowDialog() == true)
            {
                // Exports the local list, unsaved edits included, rather than a fresh copy from
                // the service.
                var configs = collection.ToArray();
                configs.SaveXML(dlg.FileName);
            }
        }

        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            //Ensure new connections had a title
            if (collection.Where(x => String.IsNullOrEmpty(x.Display)).Count() > 0)
            {
                // Save is refused while any entry has an empty Display, which
                // callback_StatusChangedEvent also uses to match entries; the first such entry is
                // selected for editing.
                MessageBox.Show("All configurations must have a display name.");
                LogMessage("All configurations must have a display name.");
                cytelorConfigs.SelectedItem = collection.First(x => String.IsNullOrEmpty(x.Display));
            }
            else
            {
                // The send runs on a pool thread and its task is never observed, so errors from
                // SetSqlConfigurations are not logged here.
                Task.Factory.StartNew(() =>
                    SafetyNet(this.Service).SetSqlConfigurations(collection.ToList())
                    );
            }
        }

        private void btnNew_Click(object sender, RoutedEventArgs e)
        {
            // New entries start as Stopped with no Display, and Save rejects them until a name is
            // typed, so focus moves to txtDisplay.
            var config = new SQLConfig() { Status = ConfigStatus.Stopped };
            collection.Add(config);

            cytelorConfigs.SelectedItem = config;
            cytelorConfigs.ScrollIntoView(config);
            txtDisplay.Focus();
        }

        private void btnDelete_Click(object sender, RoutedEventArgs e)
        {
            var itm = (SQLConfig)cytelorConfigs.SelectedItem;
            // Removal is local only; the service keeps the entry until Save.
            if(itm != null)
                collection.Remove(itm);
        }

        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            Task.Factory.StartNew(() => LoadConfigurations());
        }

        private void cmdClear_Click(object sender, RoutedEventArgs e)
        {
            txtDebug.Clear();
        }

        private void cytelorConfigs_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            var itm = (SQLConfig)cytelorConfigs.SelectedItem;
            // PasswordBox.Password cannot be data-bound, so the password is copied in by hand on
            // each selection; a blank password is shown as a placeholder of spaces.
            if (itm != null)
                pwdBox.Password = String.IsNullOrWhiteSpace(itm.Password) ? "     " : itm.Password;
        }

        private void pwdBox_PasswordChanged(object sender, RoutedEventArgs e)
        {
            var itm = (SQLConfig)cytelorConfigs.SelectedItem;
            // Every change to the box, including the one SelectionChanged makes, is written back
            // to the selected item.
            if (itm != null)
                itm.Password = pwdBox.Password;
        }

        private void btnReconnect_Click(object sender, RoutedEventArgs e)
        {
            CreateClientService();
        }

        private void btnStart_Click(object sender, RoutedEventArgs e)
        {
            Task.Factory.StartNew(() =>
            {
                // Start, Stop and Restart are not awaited, and any exception stays inside the
                // unobserved task.
                SafetyNet(Service).StartService();
            });
        }

        private void btnStop_Click(object sender, RoutedEventArgs e)
        {
            Task.Factory.StartNew(() =>
            {
                SafetyNet(Service).StopService();
            });

        }

        private void btnRestart_Click(object sender, RoutedEventArgs e)
        {
            Task.Factory.StartNew(() =>
            {
                SafetyNet(Service).RestartService();
            });
        }

        void callback_Logged(string message, string error)
        {
            LogMessage(message, error);
        }

        void callback_StatusChangedEvent(string ConfigName, ConfigStatus status)
        {
            // Matching is by Display, so with duplicate names only the first entry is updated, and
            // an unknown name is ignored.
            var config = collection.FirstOrDefault(x => x.Display == ConfigName);
            if(config != null)
                config.Status = status;
        }
    }
}
