/*
 * Sends a list of Email objects one at a time over SMTP and records each outcome on the Email
 * itself. Send takes the server, port, sender and credentials from the static Settings properties,
 * which Initilize fills by loading the settings file before SendEmails runs. SendEmails opens a
 * status window and catches every exception per email, so one failure does not stop the rest. It
 * closes the window only when all sent and CloseProcessingFormOnSucces is set.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Mail;
using System.Windows.Forms;

namespace ObtazaMailUtility
{
    /// <summary>
    /// Sends its emails by SMTP with the settings file, showing their progress in a small window.
    /// Each email's Response tells how it went.
    /// </summary>
    public class EmailProcessor
    {
        #region Properties

        public List<Email> Emails { get; } = new List<Email>();
        public bool CloseProcessingFormOnSucces { get; set; }

        #endregion

        #region Methods

        public void Initilize()
        {
            Settings.Load();
        }

        public void SendEmails()
        {
            Form processingForm = new Form { Text = "Sending Emails", Width = 480, Height = 200, StartPosition = FormStartPosition.CenterScreen };
            ListBox statusList = new ListBox { Dock = DockStyle.Fill };
            processingForm.Controls.Add(statusList);
            // Show is modeless and the loop runs on the calling thread, so the DoEvents after each
            // email is what lets the window repaint its new status line.
            processingForm.Show();

            bool allSent = true;
            foreach (Email email in Emails)
            {
                try
                {
                    Send(email);
                    email.Response = EmailResponce.SUCCESSFUL;
                    statusList.Items.Add("Sent: " + email.Subject);
                }
                catch (Exception ex)
                {
                    allSent = false;
                    email.Response = EmailResponce.FAILED;
                    email.ResponseMessage = ex.Message;
                    statusList.Items.Add("Failed: " + email.Subject + " - " + ex.Message);
                }
                Application.DoEvents();
            }

            // With an empty Emails list allSent stays true, so the window closes at once when the
            // flag is set. After any failure it stays open for the user to read.
            if (allSent && CloseProcessingFormOnSucces)
                processingForm.Close();
        }

        private static void Send(Email email)
        {
            // Disposing the message after each send also releases the files opened for its
            // attachments.
            using (MailMessage message = new MailMessage())
            using (SmtpClient client = new SmtpClient(Settings.SmtpServer, Settings.SmtpPort))
            {
                message.From = new MailAddress(Settings.FromAddress, Settings.FromName);
                // MailAddressCollection.Add parses each string, so a malformed address throws here
                // and marks only this email FAILED.
                email.To.ForEach(message.To.Add);
                email.CC.ForEach(message.CC.Add);
                email.BCC.ForEach(message.Bcc.Add);
                message.Subject = email.Subject;
                message.Body = email.FullBody;
                foreach (string attachment in email.Attachments)
                    message.Attachments.Add(new Attachment(attachment));

                client.EnableSsl = Settings.EnableSsl;
                // Credentials are set only when a user name is configured. Otherwise the client
                // sends without them.
                if (!string.IsNullOrEmpty(Settings.UserName))
                    client.Credentials = new NetworkCredential(Settings.UserName, Settings.Password);
                client.Send(message);
            }
        }

        #endregion
    }
}
