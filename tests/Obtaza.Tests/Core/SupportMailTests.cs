using System;
using System.IO;
using System.Linq;
using ObtazaMailUtility;
using Obtaza.PrideLia;
using Xunit;

namespace Obtaza.Tests.Core
{
    [Collection("Shell component")]
    public class SupportMailTests : CoreTestBase
    {
        [Fact]
        public void QueryMailWithScreenshotReachesSmtpAndMapi()
        {
            Environment.SetEnvironmentVariable("OBTAZA_MAIL_SETTINGS", Path.Combine(_folder, "Mail.settings"));
            DemoHelper.CreateObtazaUtilitySettingsFile();
            ComponentManager.ParameterInfo.EnableMailIntegration = true;
            string query = "Query " + Guid.NewGuid().ToString("N");

            Assert.True(EMailService.SendObtazaQueryMail(query));

            string mailbox = Path.Combine(Environment.GetEnvironmentVariable("SMTP_MAILBOX") ?? "/tmp/obtaza-mailbox", "new");
            string mail = Directory.GetFiles(mailbox).Select(File.ReadAllText).Single(m => m.Contains(query));
            Assert.Contains("support@helpdesk.example", mail);
            Assert.Contains("filename=ScreenShot_", mail);

            string outbox = Environment.GetEnvironmentVariable("MAPI_OUTBOX") ?? "/tmp/mapi-outbox";
            MapiMailMessage message = new MapiMailMessage(query, "Body");
            message.Recipients.Add(new Recipient(EMailService.MAIL_OBTAZA_SUPPORT, MapiMailMessage.RecipientType.To));
            string attachment = Path.Combine(_folder, "Query.txt");
            File.WriteAllText(attachment, query);
            message.Files.Add(attachment);
            message.ShowDialog();
            string sent = Directory.GetFiles(outbox).Select(File.ReadAllText).Single(m => m.Contains(query));
            Assert.Contains("Attachment: " + attachment, sent);
        }
    }
}
