/*
 * Adds a menu command that asks for a user name, fetches that customer from a SOAP web service and
 * fills the host's project data model with the customer's details. OnClick drives the flow. It
 * shows FormPwdInput in a loop until a customer is found or the dialog is cancelled. It then
 * copies a template project file into the user's Templates folder under a free name chosen by
 * GetFileName, and looks up a climate data file through ClimateDataFile. OnClick and
 * TestConnection both build their client from GetBinding and the address in PluginSettings. Error
 * texts collect in arrList, which ErrorMessages hands to the host.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.ServiceModel;
using System.Text;
using System.Windows.Forms;
using QuareTix.PV.Extension.DorraVel.ServiceReference1;
using QuareTix.PV.Extensions.Contracts;
using System.ComponentModel.Composition;

namespace QuareTix.PV.Extension.DorraVel
{
		/// <summary>
		/// The MEF export under IMenueExtender is what lets a composition container find this
		/// class; it needs the public parameterless constructor below.
		/// </summary>
		[Export(typeof(IMenueExtender))]
		public class MenueExtender : IMenueExtender
    {
        /// <summary>
        /// Messages pile up across every OnClick call; nothing in this class clears the list.
        /// </summary>
        private readonly List<string> arrList;

        #region Interface implementation

        public string BeforeMenuItemId
        {
            get { return "PV5-36"; }
        }

        public string[] ErrorMessages
        {
            // ToArray returns a new array, so the caller gets a snapshot and cannot change the
            // list.
            get { return arrList.ToArray(); }
        }

        public string Name
        {
            get { return "销售机会获取"; }
        }

        public string ParentMenueItemId
        {
            // An empty parent id is returned here rather than null.
            get { return string.Empty; }
        }



        /// <summary>
        /// Result is set to 1 only after a customer was found and mapped without error, and to 0
        /// when an exception is caught. Cancelling the dialog, or a missing template file, returns
        /// without touching Result.
        /// </summary>
        public void OnClick(PluginProjectDataModel pluginProjectDataModel)
        {
            // The endpoint is built once and reused by every retry of the loop below.
            var endpoint =
                new EndpointAddress(PluginSettings.CrmServiceAddress);

            try
            {
                // The loop ends only by a return: on cancel, after a customer has been handled, or
                // when an exception reaches the outer catch.
                while (true)
                {
                    // This is reset on each pass, so the dialog always opens with an empty name
                    // field.
                    var userName = string.Empty;
                    using (var formLogin = new FormPwdInput())
                    {
                        FormPwdInput inputForm = formLogin;
                        inputForm.Id = userName;
                        if (inputForm.ShowDialog() != DialogResult.OK)
                            return;

                        // Id is read before the using block disposes the form; afterwards the text
                        // box would no longer be usable.
                        userName = inputForm.Id;
                    }

                    try
                    {
                        Cursor.Current = Cursors.WaitCursor;
                        // A new client is created for each attempt, each with the binding settings
                        // from GetBinding.
                        var client = new ieQSolarPVWebserviceSoapClient(GetBinding(), endpoint);
                        var customer = client.GetCostumer(userName);
                        if (customer != null)
                        {
                            try
                            {
                                // The template project file is looked up in the folder that holds
                                // this plug-in's assembly.
                                var assemblyPath = Assembly.GetAssembly(typeof(MenueExtender)).Location;
                                var directoryName = new FileInfo(assemblyPath).DirectoryName; 
                                if (directoryName != null)
                                {
                                    var fullName = Path.Combine(directoryName, "ClimaPac.pvf");
                                    if (!File.Exists(fullName))
                                    {
                                        // This return sits inside the try, so the finally still
                                        // restores the cursor, and Result stays as it was.
                                        arrList.Add(string.Format("File {0} does not exist ", fullName));
                                        return;
                                    }

                                    var directoryPath = Path.Combine(pluginProjectDataModel.UserDirectory, "Templates");
                                    // GetFileName creates the Templates folder if needed and
                                    // returns a name that does not exist yet, so the copy never
                                    // replaces an earlier project.
                                    var userFileName = GetFileName(directoryPath);

                                    File.Copy(fullName, userFileName, true);

                                    pluginProjectDataModel.ClientAdressRoadAndNumber = customer.RoadAndNumber;
                                    pluginProjectDataModel.SystemAdressRoadAndNumber = string.Empty;

                                    pluginProjectDataModel.ProjectFileName = userFileName;
                                }

                                pluginProjectDataModel.ClientCountry = "中国";
                                pluginProjectDataModel.SystemCountry = "中国";

                                pluginProjectDataModel.ClientAdressCity = customer.City;
                                // A value such as "12345 Shanghai" splits into zip "12345" and
                                // city "Shanghai". With a single token, the system zip and city
                                // keep their previous values.
                                var systemLocation = customer.PvLocation.Split(' ');
                                if (systemLocation.Count() > 1)
                                {
                                    pluginProjectDataModel.SystemAdressZipCode = systemLocation[0];
                                    pluginProjectDataModel.SystemAdressCity = systemLocation[1];

                                }
                                pluginProjectDataModel.ClientAdressCity = customer.City;
                                pluginProjectDataModel.ClientAdressZipCode = customer.Plz;
                                pluginProjectDataModel.EMail = customer.EMail;
                                pluginProjectDataModel.Telephone = customer.Telephone;
                                pluginProjectDataModel.FirstName = customer.FirstName;
                                pluginProjectDataModel.LastName = customer.LastName;
                                pluginProjectDataModel.PvLocation = customer.PvLocation;
                                pluginProjectDataModel.Comment = customer.Message;

                                // A value that cannot be converted throws here and lands in the
                                // inner catch, which sets Result to 0.
                                pluginProjectDataModel.Azimut = Convert.ToInt32(customer.PVRoofAlignMent);
                                pluginProjectDataModel.Inclination = Convert.ToInt32(customer.PvRoofAngle);

                                // Without the assembly folder there is no raw climate table to
                                // read, so ClimateDataFile is skipped and ClimateDataFile keeps
                                // its earlier value.
                                if (directoryName != null)
                                {
                                    pluginProjectDataModel.ClimateDataFile = ClimateDataFile(Path.Combine(directoryName, "Raw-Data-Climate-CN.dat"), customer.PvLocationParam, 
                                        Path.Combine(pluginProjectDataModel.ClimateDirectory, "Climate-Year1"));
                                }

                                pluginProjectDataModel.NumberOfModule = 66;

                                pluginProjectDataModel.ProjectTitle = "GGH Oslo";
                                pluginProjectDataModel.OfferingNumber = string.Empty;



                            }
                            catch (Exception exception)
                            {
                                arrList.Add(exception.Message);
                                pluginProjectDataModel.Result = 0;
                                return;
                            }

                            pluginProjectDataModel.Result = 1;
                            return;
                        }

                        // After this message the loop opens the dialog again, so the user can
                        // enter another name or cancel.
                        MessageBox.Show(@"No Customer found for this 用户名");

                    }
                    finally
                    {
                        // The cursor is reset on every exit from the try, including the returns
                        // above.
                        Cursor.Current = Cursors.Default;
                    }
                }

            }

            catch (Exception exception)
            {
                // This catch covers failures outside the inner mapping block, such as the service
                // call or the dialog itself.
                MessageBox.Show(string.Format("Some error occured. Message: {0}", exception.Message));
                pluginProjectDataModel.Result = 0;
                arrList.Add(exception.Message);
            }
        }


        /// <summary>
        /// TestConnection runs the same lookup and mapping as OnClick for the fixed user
        /// "testuser", with no dialog and no retry. It does not set Result or the system address
        /// fields. Errors go into the list the caller passes, and the model is returned even when
        /// the lookup failed.
        /// </summary>
        public PluginProjectDataModel TestConnection(List<string> arrList)
        {
            var pluginProjectDataModel = new PluginProjectDataModel();
            try
            {
                var endpoint =
                    new EndpointAddress(PluginSettings.CrmServiceAddress);

                var client = new ieQSolarPVWebserviceSoapClient(GetBinding(), endpoint);
                var customer = client.GetCostumer("testuser");
                if (customer != null)
                {
                    var assemblyPath = Assembly.GetAssembly(typeof(MenueExtender)).Location;
                    var directoryName = new FileInfo(assemblyPath).DirectoryName;
                    if (directoryName != null)
                    {
                        var fullName = Path.Combine(directoryName, "ClimaPac.pvf");
                        if (!File.Exists(fullName))
                        {
                            arrList.Add(string.Format("File {0} does not exist ", fullName));
                            return pluginProjectDataModel;
                        }

                        // The path is built from the UserDirectory of the model created above, not
                        // from a model supplied by the host.
                        var directoryPath = Path.Combine(pluginProjectDataModel.UserDirectory, "Templates");
                        var userFileName = GetFileName(directoryPath);

                        File.Copy(fullName, userFileName, true);
                        pluginProjectDataModel.ProjectFileName = userFileName;

                    }

                    pluginProjectDataModel.ClientCountry = "中国";
                    pluginProjectDataModel.ClientAdressCity = customer.City;
                    pluginProjectDataModel.ClientAdressZipCode = customer.Plz;
                    pluginProjectDataModel.EMail = customer.EMail;
                    pluginProjectDataModel.Telephone = customer.Telephone;
                    pluginProjectDataModel.FirstName = customer.FirstName;
                    pluginProjectDataModel.LastName = customer.LastName;
                    pluginProjectDataModel.PvLocation = customer.PvLocation;
                    pluginProjectDataModel.Comment = customer.Message;

                    pluginProjectDataModel.Azimut = Convert.ToInt32(customer.PVRoofAlignMent);
                    pluginProjectDataModel.Inclination = Convert.ToInt32(customer.PvRoofAngle);

                    if (directoryName != null)
                    {
                        pluginProjectDataModel.ClimateDataFile = ClimateDataFile(Path.Combine(directoryName, "Raw-Data-Climate-CN.dat"), customer.PvLocationParam,
                            Path.Combine(pluginProjectDataModel.ClimateDirectory, "Climate-Year1"));
                    }

                    pluginProjectDataModel.NumberOfModule = 66;

                    pluginProjectDataModel.ProjectTitle = "GGH Oslo";
                    pluginProjectDataModel.OfferingNumber = string.Empty;

                }


            }
            catch (Exception exception)
            {
                arrList.Add(string.Format("Message: {0}", exception.Message));
            }
            return pluginProjectDataModel;
        }
        #endregion

        /// <summary>
        /// The binding uses 120-second timeouts for open, close, send and receive, and messages of
        /// at most 65536 bytes. It sends plain text in UTF-8 over HTTP with security mode None and
        /// no client credentials.
        /// </summary>
        private BasicHttpBinding GetBinding()
        {
            var binding = new BasicHttpBinding
                              {
                                  Name = "basicHttpBinding_Solar2010",
                                  CloseTimeout = new TimeSpan(0, 0, 120),
                                  OpenTimeout = new TimeSpan(0, 0, 120),
                                  ReceiveTimeout = new TimeSpan(0, 0, 120),
                                  SendTimeout = new TimeSpan(0, 0, 120),
                                  AllowCookies = false,
                                  BypassProxyOnLocal = false,
                                  HostNameComparisonMode = HostNameComparisonMode.StrongWildcard,
                                  MaxBufferSize = 65536,
                                  MaxBufferPoolSize = 524288,
                                  MaxReceivedMessageSize = 65536,
                                  MessageEncoding = WSMessageEncoding.Text,
                                  TextEncoding = Encoding.UTF8,
                                  TransferMode = TransferMode.Buffered,
                                  UseDefaultWebProxy = true,
                                  ReaderQuotas =
                                      new System.Xml.XmlDictionaryReaderQuotas
                                          {
                                              MaxDepth = 32,
                                              MaxStringContentLength = 8192,
                                              MaxArrayLength = 16384,
                                              MaxBytesPerRead = 4096,
                                              MaxNameTableCharCount = 16384
                                          },
                                  Security =
                                      new BasicHttpSecurity
                                          {
                                              Mode = BasicHttpSecurityMode.None,
                                              Transport =
                                                  new System.ServiceModel.HttpTransportSecurity
                                                      {
                                                          ClientCredentialType =
                                                              System.ServiceModel.HttpClientCredentialType.None,
                                                          ProxyCredentialType =
                                                              System.ServiceModel.HttpProxyCredentialType.None,
                                                          Realm = ""
                                                      }
                                          }

                              };
            return binding;
        }


        /// <summary>
        /// The table is read line by line and each line is split on spaces, with empty entries
        /// dropped. The fifth token of the first line whose second token equals location is
        /// combined with climateDataDirectory. For example, with location "L7", the line "x L7 a b
        /// Y7.dat" yields climateDataDirectory\Y7.dat. When no line matches, the default name below
        /// is used.
        /// </summary>
        private string ClimateDataFile(string fileName, string location, string climateDataDirectory)
        {
            var fileData = "Climate-Year 10";
            // File.OpenText throws if the table file is missing. The callers catch that and report
            // the exception message.
            using (var stream = File.OpenText(fileName))
            {
                string line;
                while ((line = stream.ReadLine()) != null)
                {
                    var values = line.Split(new[] { " " }, StringSplitOptions.RemoveEmptyEntries);
                    if (values.Any())
                    {
                        if (values[1].Equals(location))
                        {
                            fileData = values[4];
                            break;
                        }
                    }
                }
            }

            return Path.Combine(climateDataDirectory, fileData);
        }


        /// <summary>
        /// Creates the folder if needed and then names the file after the folder's last segment,
        /// adding a counter until the name is free. For example, with …\Templates the candidates
        /// are Templates.pvf, then Templates(1).pvf, then Templates(2).pvf, and so on.
        /// </summary>
        private string GetFileName(string directoryPath)
        {

            var i = 1;
            Directory.CreateDirectory(directoryPath);
            var fileName = Path.Combine(directoryPath, Path.GetFileName(directoryPath) + ".pvf");

            while (File.Exists(fileName))
            {
                // The counter starts at 1 and grows by one per taken name, so the first free
                // numbered name is returned.
                fileName = Path.Combine(directoryPath, string.Format(Path.GetFileNameWithoutExtension(directoryPath) + @"({0}).pvf", i));
                ++i;
            }
            return fileName;

        }

        public MenueExtender()
        {
            // The list is created here so that ErrorMessages and OnClick can use it from the first
            // call on.
            arrList = new List<string>();
        }
    }
}
