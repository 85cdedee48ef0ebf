/*
 * Shows one request line's document details, and binds the request-type lookup and the notes box
 * to that line's QueryType and QueryNotes. Both editors write straight into the line on every
 * change, but only while _line is set. InitializeControl fills the lookup's list, and
 * RefreshControl then selects the line's type in it.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.LookUps;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Franchise.UI.Controls
{
    /// <summary>
    /// One line of a customer-service request: the document line it is about, and the request
    /// type and notes the user enters for it (written straight into the line).
    /// </summary>
    public class QueryTransactionLineInfoControl : UserControlBase
    {
        #region Fields
        private readonly Label _lineLabel = new Label();
        private readonly QueryTypeLookUp _queryTypeLookUp = new QueryTypeLookUp();
        private readonly TextBox _notesTextBox = new TextBox();
        private FCQueryTransactionLine _line;
        #endregion

        #region Constructors
        public QueryTransactionLineInfoControl()
        {
            _lineLabel.Dock = DockStyle.Top;
            _lineLabel.Height = 40;
            _queryTypeLookUp.Dock = DockStyle.Top;
            _notesTextBox.Dock = DockStyle.Fill;
            _notesTextBox.Multiline = true;
            _notesTextBox.MaxLength = 255;
            _queryTypeLookUp.EditValueChanged += delegate { if (_line != null) _line.QueryType = _queryTypeLookUp.SelectedQueryType; };
            _notesTextBox.TextChanged += delegate { if (_line != null) _line.QueryNotes = _notesTextBox.Text; };
            Controls.Add(_notesTextBox);
            Controls.Add(new Label { Text = "Request Notes", Dock = DockStyle.Top });
            Controls.Add(_queryTypeLookUp);
            Controls.Add(new Label { Text = "Request Type", Dock = DockStyle.Top });
            // Top-docked controls added later sit higher, so from the top down: the line label,
            // the type caption, the lookup, the notes caption, then the notes box filling the
            // rest.
            Controls.Add(_lineLabel);
        }
        #endregion

        #region Public Methods
        public void InitializeControl()
        {
            _queryTypeLookUp.DataBind();
        }

        public void RefreshControl(FCQueryTransactionLine line)
        {
            // Detached while the editors are loaded, so their change events write nothing into any
            // line.
            _line = null;
            // Without a parent request the type part is empty and the label starts with a space.
            // N2 shows two decimals, so a unit price of 12.5 reads 12.50, with separators from the
            // current culture.
            _lineLabel.Text = string.Format("{0} {1}, line {2}: {3}{4}Qty {5}, Unit Price {6:N2}, Net {7:N2}",
                line.ParentQueryTransaction == null ? string.Empty : line.ParentQueryTransaction.DocumentType.ToString(),
                line.DocumentNumber, line.LineNumber, line.ProductFullDescription, Environment.NewLine,
                line.LineQuantity, line.UnitPrice, line.LineNetValue);
            _queryTypeLookUp.SelectedQueryType = line.QueryType;
            _notesTextBox.Text = line.QueryNotes;
            // Attached last, so only edits made from here on reach the line.
            _line = line;
        }
        #endregion
    }
}
