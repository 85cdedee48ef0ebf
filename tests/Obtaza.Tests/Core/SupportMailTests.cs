/*
 * Checks EMailService against two delivery folders, an SMTP mailbox and a MAPI outbox, each read
 * one file per message. Their paths come from SMTP_MAILBOX and MAPI_OUTBOX, or default under /tmp.
 * Sent returns the messages in a folder that contain a given text, and each test puts a fresh GUID
 * in that text so mail from other runs is not matched. The first test expects a licence exception
 * for a support query and nothing in either folder. The second sends one Email with integration on
 * and then off, and finds it in the SMTP folder and then the MAPI folder.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ObtazaMailUtility;
using Obtaza.PrideLia;
using PelreRex.Services.Exceptions;
using Xunit;

namespace Obtaza.Tests.Core
{
    [Collection("Shell component")]
    public class SupportMailTests : CoreTestBase
    {
        private static readonly string Mailbox = Path.Combine(Environment.GetEnvironmentVariable("SMTP_MAILBOX") ?? "/tmp/obtaza-mailbox", "new");
        private static readonly string Outbox = Environment.GetEnvironmentVariable("MAPI_OUTBOX") ?? "/tmp/mapi-outbox";

        private static string[] Sent(string folder, string text)
        {
            // A missing folder gives an empty array, so the Assert.Empty checks also pass when
            // nothing was ever delivered.
            return Directory.Exists(folder) ? Directory.GetFiles(folder).Select(File.ReadAllText).Where(m => m.Contains(text)).ToArray() : new string[0];
        }

        [Fact]
        public void SupportQueryEndsInTheLicenceRefusalAndSendsNothing()
        {
            // The settings path is pointed into the test folder before the settings file is
            // created there.
            Environment.SetEnvironmentVariable("OBTAZA_MAIL_SETTINGS", Path.Combine(_folder, "Mail.settings"));
            DemoHelper.CreateObtazaUtilitySettingsFile();
            ComponentManager.ParameterInfo.EnableMailIntegration = true;
            string query = "Query " + Guid.NewGuid().ToString("N");

            // No licence file: the client refuses (LicenseNotLoadedException); once a licence has
            // been asked of the server in this process, the server's refusal ends it instead.
            Assert.ThrowsAny<LicenseExceptionBase>(() => EMailService.SendObtazaQueryMail(query));

            Assert.Empty(Sent(Mailbox, query));
            Assert.Empty(Sent(Outbox, query));
        }

        [Fact]
        public void MailGoesBySmtpWithIntegrationOnAndByMapiWithItOff()
        {
            Environment.SetEnvironmentVariable("OBTAZA_MAIL_SETTINGS", Path.Combine(_folder, "Mail.settings"));
            DemoHelper.CreateObtazaUtilitySettingsFile();
            string subject = "Mail " + Guid.NewGuid().ToString("N");
            string attachment = Path.Combine(_folder, "Query.txt");
            File.WriteAllText(attachment, subject);
            Email mail = new Email { Subject = subject, Body = "Body" };
            EMailService.SetObtazaSupportDetails(mail);
            EMailService.AppendAttachment(new System.Text.StringBuilder(), mail, attachment);

            ComponentManager.ParameterInfo.EnableMailIntegration = true;
            Assert.True(EMailService.SendMail(mail, false));
            // Single fails if the mail arrived twice or not at all.
            string smtp = Sent(Mailbox, subject).Single();
            Assert.Contains("support@helpdesk.example", smtp);
            Assert.Contains("filename=Query.txt", smtp);

            // The MAPI path tells the user that the mail went to the mail client; the box is closed.
            ComponentManager.ParameterInfo.EnableMailIntegration = false;
            Timer timer = new Timer { Interval = 200 };
            // Each tick closes every open modal form, which lets the blocking SendMail call
            // return.
            timer.Tick += delegate { foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList()) form.Close(); };
            timer.Start();
            Assert.True(EMailService.SendMail(mail, false));
            timer.Stop();
            string mapi = Sent(Outbox, subject).Single();
            Assert.Contains("Attachment: " + attachment, mapi);
        }
    }
}
