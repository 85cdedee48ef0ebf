/*
 * Shows which document a request is about, and binds a notes box to the request's QueryNotes. The
 * TextChanged handler writes every change straight back to the request, so RefreshControl detaches
 * the request while it loads the box.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Franchise.UI.Controls
{
    /// <summary>
    /// The document of a customer-service request and the overall comment the user enters for it
    /// (written straight into the request).
    /// </summary>
    public class QueryTransactionInfoControl : UserControlBase
    {
        #region Fields
        private readonly Label _documentLabel = new Label();
        private readonly TextBox _notesTextBox = new TextBox();
        private FCQueryTransaction _queryTransaction;
        #endregion

        #region Constructors
        public QueryTransactionInfoControl()
        {
            _documentLabel.Dock = DockStyle.Top;
            _documentLabel.Height = 40;
            _notesTextBox.Dock = DockStyle.Fill;
            _notesTextBox.Multiline = true;
            // MaxLength limits only what the user types. Text loaded by RefreshControl is not cut
            // to 255 characters.
            _notesTextBox.MaxLength = 255;
            _notesTextBox.TextChanged += delegate { if (_queryTransaction != null) _queryTransaction.QueryNotes = _notesTextBox.Text; };
            Controls.Add(_notesTextBox);
            Controls.Add(new Label { Text = "Request Comment", Dock = DockStyle.Top });
            Controls.Add(_documentLabel);
        }
        #endregion

        #region Public Methods
        public void RefreshControl(FCQueryTransaction queryTransaction)
        {
            // Detached first, so setting the box text below does not write back into either the
            // old request or the new one.
            _queryTransaction = null;
            // Produces two lines: the type, number and shop, then the line count, for example "3
            // line(s) in the request".
            _documentLabel.Text = string.Format("{0} {1} - {2}{3}{4} line(s) in the request",
                queryTransaction.DocumentType, queryTransaction.DocumentNumber, queryTransaction.ShopFullName,
                Environment.NewLine, queryTransaction.Lines.Count);
            _notesTextBox.Text = queryTransaction.QueryNotes;
            _queryTransaction = queryTransaction;
        }
        #endregion
    }
}
