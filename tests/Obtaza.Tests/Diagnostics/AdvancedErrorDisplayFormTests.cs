/*
 * Shows AdvancedErrorDisplayForm for a thrown exception with an inner IOException, checks the
 * message label and the details box, and clicks the export-and-mail button. It then finds the
 * single message in the MAPI outbox whose text holds the unique title, and checks its recipient
 * and that the attached file carries the inner error. The form is closed in finally, so a failed
 * assertion does not leave it open.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Obtaza.Windows.Forms.v2.Forms;
using Xunit;

namespace Obtaza.Tests.Diagnostics
{
    public class AdvancedErrorDisplayFormTests
    {
        [Fact]
        public void ErrorForm_ShowsDetails_AndMailsThem()
        {
            // Set with the MAPI32 stand-in by stubs/start-services.sh; without it the click would end in an error box.
            string outbox = Environment.GetEnvironmentVariable("MAPI_OUTBOX");
            Assert.NotNull(outbox);
            string title = "Import Error " + Guid.NewGuid().ToString("N");
            Exception error;
            // The exception is thrown and caught rather than just constructed, so its stack trace
            // is filled in and names this test method, as the details assertion requires.
            try { throw new InvalidOperationException("Posting failed", new IOException("Disk full")); }
            catch (Exception ex) { error = ex; }

            AdvancedErrorDisplayForm form = new AdvancedErrorDisplayForm();
            form.InitializeForm(error, title);
            form.Show();
            try
            {
                Assert.Equal("Posting failed", form.Controls.Find("errorMessageLabel", true).Single().Text);
                string details = form.Controls.Find("errorAdvancedDetailsMemoEdit", true).Single().Text;
                Assert.Contains("Disk full", details);
                Assert.Contains("ErrorForm_ShowsDetails_AndMailsThem", details);

                ((Button)form.Controls.Find("exportAndMailButton", true).Single()).PerformClick();
            }
            finally
            {
                form.Close();
            }

            string mail = Directory.GetFiles(outbox).Select(File.ReadAllText).Single(m => m.Contains(title));
            Assert.Contains("To: development@product-support.example", mail);
            // Substring(12) drops the 12 characters of "Attachment: ", leaving the file path.
            string attachment = mail.Split('\n').Single(l => l.StartsWith("Attachment: ")).Substring(12);
            Assert.Contains("Disk full", File.ReadAllText(attachment));
            File.Delete(attachment);
        }
    }
}
