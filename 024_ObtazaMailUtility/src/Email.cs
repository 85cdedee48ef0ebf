using System;
using System.Collections.Generic;

namespace ObtazaMailUtility
{
    public enum EmailResponce
    {
        NOTSENT,
        SUCCESSFUL,
        FAILED
    }

    /// <summary>
    /// A mail for the EmailProcessor: recipients, attached files, subject, body and signature.
    /// </summary>
    public class Email
    {
        #region Properties

        public List<string> To { get; } = new List<string>();
        public List<string> CC { get; } = new List<string>();
        public List<string> BCC { get; } = new List<string>();
        public List<string> Attachments { get; } = new List<string>();
        public string Subject { get; set; }
        public string Body { get; set; }
        public string Signature { get; set; }
        /// <summary>The body followed by the signature, as it is sent.</summary>
        public string FullBody
        {
            get { return string.IsNullOrEmpty(Signature) ? Body : Body + Environment.NewLine + Signature; }
        }
        /// <summary>Whether the user may edit the mail before it is sent.</summary>
        public bool IsReadOnly { get; set; }
        public EmailResponce Response { get; set; }
        public string ResponseMessage { get; set; }

        #endregion
    }
}
