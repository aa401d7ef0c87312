using System;
using System.Collections.Generic;
using System.ComponentModel.Composition;
using System.ComponentModel.Composition.Hosting;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using CrmWebService;
using QuareTix.PV.Extensions.Contracts;
using Xunit;

namespace QuareTix.PV.Extension.DorraVel.Tests
{
    /// <summary>
    /// An application's config folder holding the plug-in alone with its data files and its config,
    /// which points it at the CRM stand-in on a free loopback port. One for all tests: a process
    /// loads the plug-in once, as FormMain does.
    /// </summary>
    public sealed class PluginFolder : IDisposable
    {
        public const string PluginDll = "QuareTix.PV.Extension.DorraVel.dll";

        public readonly string Root = Path.Combine(Path.GetTempPath(), "DorraVelTests-" + Guid.NewGuid().ToString("N"));
        public readonly string ConfigDir;
        private readonly CrmStandIn crm;

        public PluginFolder()
        {
            ConfigDir = Directory.CreateDirectory(Path.Combine(Root, "QuareTixPV", "config")).FullName;
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plugin", PluginDll), Path.Combine(ConfigDir, PluginDll));
            File.WriteAllText(Path.Combine(ConfigDir, "ClimaPac.pvf"), "project template");
            File.WriteAllText(Path.Combine(ConfigDir, "Raw-Data-Climate-CN.dat"),
                "1 Shanghai 31.2 121.5 Shanghai.wbv\n2 Beijing 39.9 116.4 Beijing.wbv\n");

            var customers = Path.Combine(Root, "customers.xml");
            File.WriteAllText(customers,
                "<Customers><Customer user=\"testuser\"><FirstName>Wei</FirstName><LastName>Zhang</LastName>" +
                "<RoadAndNumber>Jianguo Road 88</RoadAndNumber><Plz>100022</Plz><City>Beijing</City>" +
                "<PvLocation>100022 Beijing</PvLocation><PvLocationParam>Beijing</PvLocationParam>" +
                "<PVRoofAlignMent>180</PVRoofAlignMent><PvRoofAngle>30</PvRoofAngle></Customer></Customers>");

            var port = FreePort();
            crm = new CrmStandIn(string.Format("http://localhost:{0}/", port), customers);
            File.WriteAllText(Path.Combine(ConfigDir, PluginDll + ".config"), string.Format(
                "<configuration><appSettings><add key=\"CrmServiceAddress\" value=\"http://localhost:{0}/SecurityServices/ieQWebService/ieQSolarPVWebservice.asmx\" /></appSettings></configuration>",
                port));
        }

        public void Dispose()
        {
            crm.Dispose();
        }

        private static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }
    }

    /// <summary>
    /// The plug-in as FormMain runs it: composed by MEF from the first DLL of the config folder, its
    /// click asking for a user name and fetching that customer from the CRM stand-in. (Its item's place
    /// in FormMain's menu: QuareTix.PV.Main.Tests PluginMenuTests.)
    /// </summary>
    public class MenueExtenderTests : IClassFixture<PluginFolder>
    {
        private readonly PluginFolder folder;
        private readonly string userDir;

        [ImportMany]
        private IEnumerable<IMenueExtender> MenueExtenders { get; set; }

        public MenueExtenderTests(PluginFolder folder)
        {
            this.folder = folder;
            userDir = Directory.CreateDirectory(Path.Combine(folder.Root, Guid.NewGuid().ToString("N"))).FullName;
        }

        [Fact]
        public void A_known_user_fills_the_project_from_the_crm()
        {
            var data = new PluginProjectDataModel { UserDirectory = userDir, ClimateDirectory = Path.Combine(userDir, "Meteo") };

            var messages = Click(data, "testuser");

            Assert.Empty(messages);
            Assert.Equal(1, data.Result);
            Assert.Equal("project template", File.ReadAllText(data.ProjectFileName));
            Assert.Equal("Beijing", data.ClientAdressCity);
            Assert.Equal("100022", data.SystemAdressZipCode);
            Assert.Equal(180, data.Azimut);
            Assert.Equal(30, data.Inclination);
            Assert.Equal(Path.Combine(userDir, "Meteo", "Climate-Year1", "Beijing.wbv"), data.ClimateDataFile);
        }

        [Fact]
        public void An_unknown_user_is_told_so_and_asked_again()
        {
            var data = new PluginProjectDataModel { UserDirectory = userDir, ClimateDirectory = userDir };

            // "nobody" gets the message; the second prompt is cancelled.
            var messages = Click(data, "nobody");

            Assert.Single(messages);
            Assert.Contains("No Customer found", messages[0]);
            Assert.Equal(0, data.Result);
            Assert.Null(data.ProjectFileName);
        }

        [Fact]
        public void A_second_offer_gets_its_own_project_file_beside_the_first()
        {
            var first = new PluginProjectDataModel { UserDirectory = userDir, ClimateDirectory = userDir };
            var second = new PluginProjectDataModel { UserDirectory = userDir, ClimateDirectory = userDir };

            Click(first, "testuser");
            Click(second, "testuser");

            Assert.Equal(1, second.Result);
            Assert.NotEqual(first.ProjectFileName, second.ProjectFileName);
            Assert.Equal(Path.GetDirectoryName(first.ProjectFileName), Path.GetDirectoryName(second.ProjectFileName));
            Assert.Equal("project template", File.ReadAllText(second.ProjectFileName));
        }

        private IEnumerable<IMenueExtender> ComposeLikeFormMain()
        {
            var extensionPath = Directory.EnumerateFiles(folder.ConfigDir, "*.dll").First();
            var container = new CompositionContainer(new AssemblyCatalog(extensionPath));
            AttributedModelServices.ComposeParts(container, this);
            return MenueExtenders;
        }

        /// <summary>
        /// Runs the plug-in's click, answering its login form with the given user names in turn
        /// (then Cancel) and closing every message box; returns the message boxes' texts.
        /// </summary>
        private List<string> Click(PluginProjectDataModel data, params string[] userNames)
        {
            var extender = ComposeLikeFormMain().Single();
            var answers = new Queue<string>(userNames);
            var messages = new List<string>();
            using (var timer = new Timer { Interval = 100 })
            {
                timer.Tick += (s, e) =>
                {
                    foreach (var form in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList())
                    {
                        // The plug-in's own form type, from the copy MEF loaded out of the config folder.
                        if (form.GetType().Name == "FormPwdInput")
                        {
                            if (answers.Count > 0)
                            {
                                form.GetType().GetProperty("Id").SetValue(form, answers.Dequeue());
                                form.DialogResult = DialogResult.OK;
                            }
                            else
                            {
                                form.DialogResult = DialogResult.Cancel;
                            }
                        }
                        else
                        {
                            messages.Add(MessageText(form));
                            form.Close();
                        }
                    }
                };
                timer.Start();
                extender.OnClick(data);
            }
            return messages;
        }

        /// <summary>The text of a message box: Mono's message box form keeps it in a field of its own.</summary>
        private static string MessageText(Form messageBox)
        {
            return string.Join(" ", messageBox.GetType()
                .GetFields(System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.DeclaredOnly)
                .Where(f => f.FieldType == typeof(string))
                .Select(f => (string)f.GetValue(messageBox)));
        }
    }
}
