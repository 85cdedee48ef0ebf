/*
 * Builds and sends support mails: error reports with a screenshot and stack trace, free-text
 * queries with a screenshot, and report settings files. Each Send method creates an Email and
 * fills its recipients through SetObtazaSupportDetails. It builds the body from the shared top
 * section, an attachment line, its own section and the end marker, then passes the mail to
 * SendMail. SendMail either hands the message to the system mail client through MAPI or sends it
 * through EmailProcessor, depending on whether integration is enabled.
 */
using System;
using System.Text;
using System.Threading;
using System.IO;
using System.Drawing.Imaging;
using Obtaza.Windows.Forms;
using System.Drawing;
using System.Windows.Forms;
using PelreRex.Services;
using ObtazaMailUtility;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia
{
    public class EMailService
    {
        public const string MAIL_OBTAZA_SUPPORT = @"support@helpdesk.example";
        public const string MAIL_OBTAZA_DEV = @"development@helpdesk.example";
        public const string MAIL_GARVEDEX_SUPPORT = @"customerservice@distributor.example";

        /// <summary>
        /// Starts from the licence customer code for PRIDELIA and replaces it with the Sage company
        /// name whenever a Sage instance is running, so the name still resolves outside Sage.
        /// </summary>
        private static string GetCompanyName()
        {
            string companuName = LicenseService.GetCustomerCode("PRIDELIA");
            if (SageApplication.RunningInstance != null)
                companuName = SageApplication.CompanyName;

            return companuName;
        }

        public static void SetObtazaSupportDetails(Email supportMail)
        {
            // In demo mode both To and CC go to the demo mailbox, so demo installs never write to
            // the real support addresses.
            if (ComponentManager.ParameterInfo.IsDemo)
            {
                supportMail.To.Add(DemoHelper.MAIL_DEMO);
                supportMail.CC.Add(DemoHelper.MAIL_DEMO);
            }
            else
            {
                supportMail.To.Add(EMailService.MAIL_OBTAZA_SUPPORT);
                supportMail.CC.Add(EMailService.MAIL_OBTAZA_DEV);
            }

            supportMail.Signature = string.Format("[Software] {0}", "PrideLiaions (for EvdeVia's)");
        }

        /// <summary>
        /// The header records who sent the report and where: domain and user, machine, OS, the Sage
        /// version and the company name, with tab-separated labels and a dashed rule at the end.
        /// </summary>
        public static string BuildObtazaSupportMailBodyTop()
        {
            StringBuilder sbMailBody = new StringBuilder();
            sbMailBody.AppendLine(string.Format("Domain\\User:\t{0}\\{1}", Environment.UserDomainName, Environment.UserName));
            sbMailBody.AppendLine(string.Format("Machine:\t{0}", Environment.MachineName));
            sbMailBody.AppendLine(string.Format("OS Version:\t{0}", Environment.OSVersion.ToString()));
            sbMailBody.AppendLine();
            sbMailBody.AppendLine(string.Format("Sage Version:\t{0}", SageApplication.SageLine50Version));
            sbMailBody.AppendLine(string.Format("Company Name:\t{0}", GetCompanyName()));
            sbMailBody.AppendLine("----------------------------------------");
            return sbMailBody.ToString();
        }

        public static string BuildObtazaSupportMailBodyError(Exception ex)
        {
            StringBuilder sbMailBody = new StringBuilder();
            sbMailBody.AppendLine(string.Format("Error Date:\t{0}", DateTime.Now.ToString()));
            sbMailBody.AppendLine();
            sbMailBody.AppendLine(string.Format("Error Message:"));
            sbMailBody.AppendLine(ex.Message);
            sbMailBody.AppendLine();
            sbMailBody.AppendLine();
            sbMailBody.AppendLine(string.Format("Stack Trace:"));
            sbMailBody.AppendLine(ex.StackTrace);
            sbMailBody.AppendLine("----------------------------------------");
            return sbMailBody.ToString();
        }

        public static string BuildObtazaSupportMailBodyEnd()
        {
            StringBuilder sbMailBody = new StringBuilder();
            sbMailBody.AppendLine("----------------------------------------");
            sbMailBody.AppendLine(string.Format("***END OF MAIL BODY***"));
            sbMailBody.AppendLine("----------------------------------------");
            return sbMailBody.ToString();
        }

        /// <summary>
        /// A missing file is thrown and caught here so the mail can still go out. Instead of an
        /// Attachment line, the body then gets an error block with the message, for example "File
        /// not found: " when SaveScreenShot returned an empty string.
        /// </summary>
        public static void AppendAttachment(StringBuilder mailBody, Email supportMail, string attachmentPath)
        {
            try
            {
                if (File.Exists(attachmentPath) == false)
                {
                    throw new Exception(string.Format("File not found: {0}", attachmentPath));
                }

                supportMail.Attachments.Add(attachmentPath);
                mailBody.AppendLine(string.Format("Attachment:\t{0}", Path.GetFileName(attachmentPath)));
                mailBody.AppendLine("----------------------------------------");
            }
            catch (Exception ex)
            {
                mailBody.AppendLine("----------------------------------------");
                mailBody.AppendLine("ERROR WHILE ATTCHING FILE");
                mailBody.AppendLine(ex.Message);
                mailBody.AppendLine("----------------------------------------");
            }
        }

        public static bool SendObtazaSupportMail(Exception ex)
        {
            Email supportMail = new Email();
            SetObtazaSupportDetails(supportMail);
            supportMail.Subject = string.Format("PrideLiaions - Error Report [{0}]", GetCompanyName());

            StringBuilder sbMailBody = new StringBuilder();
            sbMailBody.AppendLine(BuildObtazaSupportMailBodyTop());
            // The screenshot is taken while the mail is being built, so it shows the screen as it
            // is at the moment of sending, including any error dialog still on screen.
            AppendAttachment(sbMailBody, supportMail, SaveScreenShot());
            sbMailBody.AppendLine(BuildObtazaSupportMailBodyError(ex));
            sbMailBody.AppendLine(BuildObtazaSupportMailBodyEnd());

            supportMail.Body = sbMailBody.ToString();
            // All three Send methods mark the finished mail read-only before sending it.
            supportMail.IsReadOnly = true;
            return SendMail(supportMail, false);
        }

        public static bool SendObtazaQueryMail(string queryMessage)
        {
            Email supportMail = new Email();
            SetObtazaSupportDetails(supportMail);
            supportMail.Subject = string.Format("PrideLiaions - Query [{0}]", GetCompanyName());

            StringBuilder sbMailBody = new StringBuilder();
            sbMailBody.AppendLine(BuildObtazaSupportMailBodyTop());
            AppendAttachment(sbMailBody, supportMail, SaveScreenShot());
            sbMailBody.AppendLine();
            sbMailBody.AppendLine("Client's Query Message:");
            sbMailBody.AppendLine(queryMessage);
            sbMailBody.AppendLine();
            sbMailBody.AppendLine(BuildObtazaSupportMailBodyEnd());

            supportMail.Body = sbMailBody.ToString();
            supportMail.IsReadOnly = true;
            return SendMail(supportMail, false);
        }

        public static bool SendObtazaMailReportSettings(string attachment)
        {
            Email supportMail = new Email();
            SetObtazaSupportDetails(supportMail);
            supportMail.Subject = string.Format("PrideLiaions - Report Settings File [{0}]", GetCompanyName());

            StringBuilder sbMailBody = new StringBuilder();
            sbMailBody.AppendLine(BuildObtazaSupportMailBodyTop());
            AppendAttachment(sbMailBody, supportMail, attachment);
            sbMailBody.AppendLine();
            sbMailBody.AppendLine("Report Settings file attached");
            sbMailBody.AppendLine();
            sbMailBody.AppendLine(BuildObtazaSupportMailBodyEnd());

            supportMail.Body = sbMailBody.ToString();
            supportMail.IsReadOnly = true;
            return SendMail(supportMail, false);
        }

        /// <summary>
        /// When the Sage component is initialized, the integration choice comes from the parameter
        /// EnableMailIntegration; otherwise the presence of a mail settings file decides.
        /// </summary>
        public static bool SendMail(Email mail, bool askConfirmation)
        {
            if (SageApplication.ComponentIsInitialized)
            {
                return SendMail(mail, ComponentManager.ParameterInfo.EnableMailIntegration, askConfirmation);
            }
            else
            {
                return SendMail(mail, Settings.HasSettingsFile, askConfirmation);
            }
        }

        /// <summary>
        /// The return value means different things on each path. Through MAPI it is the user's
        /// answer when confirmation is asked and true otherwise. Through the integrated processor
        /// it is true only when the mail's Response is SUCCESSFUL.
        /// </summary>
        private static bool SendMail(Email mail, bool useIntegration, bool askConfirmation)
        {
            if (useIntegration == false)
            {
                // FullBody is used here rather than Body, and To, CC and BCC are copied as
                // separate recipient types so the client keeps the same addressing.
                MapiMailMessage message = new MapiMailMessage(mail.Subject, mail.FullBody);
                foreach (string toAddress in mail.To)
                    message.Recipients.Add(new Recipient(toAddress, MapiMailMessage.RecipientType.To));
                foreach (string toCC in mail.CC)
                    message.Recipients.Add(new Recipient(toCC, MapiMailMessage.RecipientType.CC));
                foreach (string toBCC in mail.BCC)
                    message.Recipients.Add(new Recipient(toBCC, MapiMailMessage.RecipientType.BCC));

                foreach (string attachment in mail.Attachments)
                    message.Files.Add(attachment);

                // Hands the message to the operating system's default mail client; the user is
                // expected to send it from there.
                message.ShowDialog();

                // MAPI gives no delivery result, so with askConfirmation the user's Yes or No
                // becomes the return value; otherwise the user only gets an information box.
                if (askConfirmation)
                    return MyMessageBox.IsConfirmed("An email object has been sent to the operative system, if you have a default Mail client set-up on your system an email should open in few moment for you to send.\n\nNOTE: To enable the integrated email service run the options 'Restaurant Settings'.\n\nClick 'Yes' if the mail was successfully generated.\nClick 'No' otherwise");
                else
                    MyMessageBox.Show("An email object has been sent to the operative system, if you have a default Mail client set-up on your system an email should open in few moment for you to send.\n\nNOTE: To enable the integrated email service run the options 'Restaurant Settings'.");
            }
            else
            {
                // The processor is initialized before the mail is queued.
                // CloseProcessingFormOnSucces closes its progress form automatically when sending
                // succeeds.
                EmailProcessor processor = new EmailProcessor();
                processor.Initilize();

                processor.Emails.Add(mail);
                processor.CloseProcessingFormOnSucces = true;
                processor.SendEmails();

                return mail.Response == EmailResponce.SUCCESSFUL;
            }

            // This point is reached only on the MAPI path without confirmation.
            return true;
        }

        /// <summary>
        /// Any failure while capturing or writing returns an empty string instead of throwing;
        /// AppendAttachment then records the missing file in the body.
        /// </summary>
        public static string SaveScreenShot()
        {
            try
            {
                Thread.Sleep(500);

                // The file name has a timestamp to the second in the temp folder, so two captures
                // in the same second share a name and File.Create overwrites the first.
                string path = string.Format("{0}\\ScreenShot_{1}.jpg", ComponentManager.ApplicationFolderPathTemp, DateTime.Now.ToString("yyyyMMdd_HHmmss"));
                Image img = GetScreenShot();
                using (FileStream file = File.Create(path)) img.Save(file, ImageFormat.Jpeg);

                return path;
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }

        public static Image GetScreenShot()
        {
            return GetScreenShot(null);
        }

        /// <summary>
        /// With no form, this captures the primary screen's working area from screen origin (0,0).
        /// With a form, it captures the form's own size from its location, for example a 800x600
        /// form at (100,50) copies that rectangle into a new 800x600 bitmap.
        /// </summary>
        public static Image GetScreenShot(Form form)
        {
            Graphics g = null;

            try
            {
                Size size = Screen.PrimaryScreen.WorkingArea.Size;

                if (form != null)
                    size = form.Size;

                Bitmap img = new Bitmap(size.Width, size.Height);
                g = Graphics.FromImage(img);

                int locationX = 0;
                int locationY = 0;

                if (form != null)
                {
                    locationX = form.Location.X;
                    locationY = form.Location.Y;
                }

                g.CopyFromScreen(locationX, locationY, 0, 0, size);

                return img;

            }
            catch (Exception)
            {
                throw;
            }
            finally
            {
                // Only the Graphics object is disposed here; the returned bitmap belongs to the
                // caller.
                if (g != null)
                {
                    g.Dispose();
                    g = null;
                }
            }
        }
    }
}
