/*
 * Exercises the wizard pages as a user would. Each page is created, given its arguments, shown,
 * filled in by control name and clicked, while a timer closes any message box and counts it. A
 * page reports how it ended as a value under its page id in the results section of the running INI
 * file. It stores its entries in its own INI file, under a section named after that id. Because
 * those files outlive a test, each test first calls Forget to delete the page's file and reset its
 * outcome to "0". The tests expect "1" after Next, "2" after Cancel or closing, and "12" after
 * Back.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using SetupHelper.Forms;
using Xunit;

namespace SetupHelper.Tests
{
    /// <summary>
    /// The ShowDialog pages, created and given their arguments as Program.Main does, then shown and
    /// clicked. Settings are "control=value" pairs separated by '|'.
    /// </summary>
    public class WizardPageTests
    {
        static WizardPageTests()
        {
            // Touching JobTests points the registry at its test folder, so no page reads the machine's.
            Directory.CreateDirectory(JobTests.Dir);
        }

        private static SetupWizardBase Open(Type pageType, params string[] args)
        {
            // ReadArguments runs before Show, so the arguments are set when the page loads.
            // DoEvents then handles the messages that showing queued, and a page may already have
            // closed itself by then.
            SetupWizardBase page = (SetupWizardBase)Activator.CreateInstance(pageType);
            page.ReadArguments(new List<string>(args));
            page.Show();
            Application.DoEvents();
            return page;
        }

        private static Control Find(Form page, string name)
        {
            // Searches nested containers too; a name that is not found throws instead of returning
            // null.
            return page.Controls.Find(name, true)[0];
        }

        private static void Set(Form page, string settings)
        {
            foreach (string setting in settings.Split('|'))
            {
                // pair[1] is the text between the first and any second '='; surrounding spaces are
                // kept, so " DB1\SQL " reaches the box unchanged.
                string[] pair = setting.Split('=');
                Control c = Find(page, pair[0]);
                // Any control that is not a TextBox or CheckBox is cast to RadioButton, and
                // bool.Parse accepts "True" and "False" in any case.
                if (c is TextBox) c.Text = pair[1];
                else if (c is CheckBox) ((CheckBox)c).Checked = bool.Parse(pair[1]);
                else ((RadioButton)c).Checked = bool.Parse(pair[1]);
            }
        }

        private static string Get(Form page, string name)
        {
            Control c = Find(page, name);
            // Check states come back as "True" or "False", the same form Set accepts.
            return c is TextBox ? c.Text : (c is CheckBox ? ((CheckBox)c).Checked : ((RadioButton)c).Checked).ToString();
        }

        /// <summary>Runs the action and answers every message box shown meanwhile; gives their number.</summary>
        private static int Answering(Action action)
        {
            int boxes = 0;
            // A Windows Forms timer ticks on the UI thread whenever messages are pumped, including
            // inside a modal box's own loop, so it can close boxes that would block the action.
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += delegate
            {
                // ToList copies the matches first, because closing a form changes OpenForms while
                // it is being enumerated.
                foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name.Contains("MessageBox")).ToList())
                {
                    boxes++;
                    f.Close();
                }
            };
            timer.Start();
            action();
            // Pumps messages once more after the action, so anything still queued is handled
            // before the timer is disposed.
            Application.DoEvents();
            timer.Dispose();
            return boxes;
        }

        private static int Click(Form page, string button)
        {
            // PerformClick runs the button's Click handler synchronously; the result is how many
            // boxes the click produced.
            return Answering(() => ((Button)Find(page, button)).PerformClick());
        }

        private static string Outcome(SetupWizardBase page)
        {
            return INIHelper.ReadValue(Program.RunningINIFile, SetupWizardBase.ResultsSection, page.WizardPageId);
        }

        private static void Forget(Type pageType)
        {
            SetupWizardBase page = (SetupWizardBase)Activator.CreateInstance(pageType);
            // A throwaway instance supplies the page id, whose string is parsed back to the enum
            // to locate the page's INI file; File.Delete does nothing when the file is absent.
            File.Delete(INIHelper.GetIniFile((Program.WizardPageId)Enum.Parse(typeof(Program.WizardPageId), page.WizardPageId)));
            // "0" means no outcome yet, so a test can tell whether the page wrote one.
            INIHelper.WriteValue(Program.RunningINIFile, SetupWizardBase.ResultsSection, page.WizardPageId, "0");
            page.Dispose();
        }

        [Theory]
        [InlineData(typeof(FrmWebsiteInfo), "", "txtSiteName=Intranet|txtPort=8080", "WebsiteName=Intranet|WebsitePort=8080")]
        [InlineData(typeof(FrmDbServerOption), "", "rbExisting=True|txtServerName= DB1\\SQL ", "ActionMode=NotInstall|DbServerName=DB1\\SQL")]
        [InlineData(typeof(FrmLicenseServer), "", "txtServerName=lic01", "LicenseServerName=lic01")]
        [InlineData(typeof(FrmVirtualAppInfo), "", "txtEmployeeName=Web1|ckEmployee=True|txtAdminName=Adm1|txtReporterName=Rep1",
            "WebAccessName=Web1|WebAccessEnabled=True|AdminName=Adm1|AdminEnabled=False|ReporterName=Rep1")]
        [InlineData(typeof(FrmVirtualAppInfo), "/e 3", "txtEmployeeName=Web1|txtReporterName=Rep1", "WebAccessName=Web1|ReporterName=")]
        public void NextWritesTheParametersAndNextOutcomeAndANewPageShowsThem(Type pageType, string args, string settings, string written)
        {
            Forget(pageType);
            // An argument string such as "/e 3" is split on spaces, with empty pieces dropped.
            SetupWizardBase page = Open(pageType, args.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries));
            Set(page, settings);
            // No message box means every check passed; the page then disposes itself and writes
            // outcome "1".
            Assert.Equal(0, Click(page, "btnNext"));
            Assert.True(page.IsDisposed);
            Assert.Equal("1", Outcome(page));
            string iniFile = INIHelper.GetIniFile((Program.WizardPageId)Enum.Parse(typeof(Program.WizardPageId), page.WizardPageId));
            foreach (string pair in written.Split('|'))
            {
                string[] kv = pair.Split('=');
                Assert.Equal(kv[1], INIHelper.ReadValue(iniFile, page.WizardPageId, kv[0]));
            }

            // A fresh page has to load the saved values, which come back trimmed, so " DB1\SQL "
            // returns as "DB1\SQL".
            SetupWizardBase again = Open(pageType, args.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries));
            foreach (string pair in settings.Split('|'))
            {
                string[] kv = pair.Split('=');
                // With /e 3 the reporter name is saved empty, so its box is not compared.
                if (kv[0] != "txtReporterName" || args == "")
                    Assert.Equal(kv[1].Trim(), Get(again, kv[0]));
            }
            if (args == "/e 3")
            {
                // /e 3 also hides the customer and partner name boxes.
                Assert.False(Find(again, "txtCustomerName").Visible || Find(again, "txtPartnerName").Visible);
            }
            again.Close();
        }

        [Theory]
        [InlineData(typeof(FrmWebsiteInfo), "txtSiteName= ")]
        [InlineData(typeof(FrmWebsiteInfo), "txtPort=")]
        [InlineData(typeof(FrmDbServerOption), "rbExisting=True|txtServerName=")]
        [InlineData(typeof(FrmLicenseServer), "txtServerName= ")]
        [InlineData(typeof(FrmVirtualAppInfo), "txtAdminName=")]
        [InlineData(typeof(FrmVirtualAppInfo), "txtAdminName= valrariawebaccess")]
        [InlineData(typeof(FrmVirtualAppInfo), "txtReporterName=ValrariaPartner")]
        public void AFailedCheckKeepsThePageOpenWithoutAnOutcome(Type pageType, string settings)
        {
            Forget(pageType);
            SetupWizardBase page = Open(pageType);
            Set(page, settings);
            // The failed check shows exactly one box, the page stays open, and the outcome keeps
            // Forget's "0".
            Assert.Equal(1, Click(page, "btnNext"));
            Assert.False(page.IsDisposed);
            Assert.Equal("0", Outcome(page));
            page.Close();
        }

        [Theory]
        [InlineData(typeof(FrmWebsiteInfo))]
        public void BackAndCancelWriteTheirOutcomeAndNoParameters(Type pageType)
        {
            Forget(pageType);
            SetupWizardBase page = Open(pageType);
            Click(page, "btnCancel");
            Assert.True(page.IsDisposed);
            // Cancel gives "2", Back gives "12", and closing the window without any button also
            // gives "2".
            Assert.Equal("2", Outcome(page));
            page = Open(pageType);
            Click(page, "btnBack");
            Assert.Equal("12", Outcome(page));
            page = Open(pageType);
            page.Close();
            Assert.Equal("2", Outcome(page));
            // None of these endings writes the page's own INI file, which Forget deleted.
            Assert.False(File.Exists(INIHelper.GetIniFile((Program.WizardPageId)Enum.Parse(typeof(Program.WizardPageId), page.WizardPageId))));
        }

        [Fact]
        public void UnattendedReportingPageWithoutAReportServerClearsItsSettingsAndCancels()
        {
            Forget(typeof(FrmSSRSSettings));
            // With /u the page disposes itself while still inside Open, writing outcome "2" and an
            // INI file with three emptied keys.
            SetupWizardBase page = Open(typeof(FrmSSRSSettings), "/u");
            Assert.True(page.IsDisposed);
            Assert.Equal("2", Outcome(page));
            Assert.Equal(new[] { "[MaxSSRSSettings]", "RsInstanceName=", "MaxServerURL=", "RsServerURL=" },
                File.ReadAllLines(INIHelper.GetIniFile(Program.WizardPageId.MaxSSRSSettings)));
        }

        [Fact]
        public void WebAccessUrlPassesOnlyWhereItsAuthenticationServiceAnswers()
        {
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:18096/");
            listener.Start();
            ThreadPool.QueueUserWorkItem(delegate
            {
                // Serves exactly the two requests made by the two validations below. Both get the
                // same SOAP body, with status 200 only for the authentication service path and 404
                // for any other.
                for (int i = 0; i < 2; i++)
                {
                    HttpListenerContext c = listener.GetContext();
                    byte[] body = Encoding.UTF8.GetBytes("<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>" +
                        "<GetAddressBooksResponse xmlns=\"http://tempuri.org/\"><GetAddressBooksResult/></GetAddressBooksResponse></soap:Body></soap:Envelope>");
                    c.Response.StatusCode = c.Request.Url.AbsolutePath == "/Web/Services/AuthenticationService.asmx" ? 200 : 404;
                    c.Response.ContentType = "text/xml; charset=utf-8";
                    c.Response.OutputStream.Write(body, 0, body.Length);
                    c.Response.Close();
                }
            });
            SetupWizardBase page = Open(typeof(FrmSSRSSettings));
            // ValidateInput is private, so it is reached through reflection; it returns whether
            // the input passed.
            MethodInfo validate = typeof(FrmSSRSSettings).GetMethod("ValidateInput", BindingFlags.NonPublic | BindingFlags.Instance);
            try
            {
                bool passed = false;
                // The page appends the service path to this base URL, so the request lands on the
                // one path the listener accepts.
                Set(page, "txtMaxUrl=http://127.0.0.1:18096/Web");
                Assert.Equal(0, Answering(() => passed = (bool)validate.Invoke(page, null)));
                Assert.True(passed);
                Set(page, "txtMaxUrl=http://127.0.0.1:18096/Other");
                // Under /Other the listener answers 404, so validation fails and shows one box.
                Assert.Equal(1, Answering(() => passed = (bool)validate.Invoke(page, null)));
                Assert.False(passed);
            }
            finally
            {
                // Closing both in finally releases the port and the window even when an assertion
                // fails.
                listener.Close();
                page.Close();
            }
        }
    }
}
