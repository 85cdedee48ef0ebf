/*
 * Builds and sends two kinds of email about an imported supplier invoice file.
 * SendObtazaSupportMail reports import errors to support. It attaches the imported file and lists
 * each pending document and line that is flagged with an error. SendMartinBrowerSupportMail sends
 * the invoice's open query transactions to the supplier's customer service, with a subject from
 * CompileSubject and one body section per query from CompileQueryTransactionDetails. It marks
 * those queries as logged only after the send succeeds.
 */
using Obtaza.CodeBase;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using ObtazaMailUtility;
using static SageL50Shell.Core.Component;
using System;
using System.Text;

namespace Obtaza.PrideLia.Franchise
{
    public class DocumentQueryEMailService
    {
        public static bool SendObtazaSupportMail(FCSupplierInvoice _supplierInvoice)
        {
            Email email = new Email();
            EMailService.SetObtazaSupportDetails(email);
            email.Subject =
                $@"PrideLiaions - MB File Import Error [{SageApplication.CompanyName}]";
            StringBuilder _body = new StringBuilder();

            _body.AppendLine(EMailService.BuildObtazaSupportMailBodyTop());
            // The attachment path is ImportPath joined with the invoice's file name, so the
            // attached file is looked for in the import folder.
            EMailService.AppendAttachment(_body, email, MyFile.Join(ComponentManager.ParameterInfo.ImportPath, _supplierInvoice.FileName));

            _body.AppendLine(
                $"Document:\t{_supplierInvoice.DocumentNumber} [{
                        _supplierInvoice.DocumentDate.ToString("dd/MM/yyyy")
                    }]");
            _body.AppendLine($"Error Message:\t{_supplierInvoice.ErrorMessage}");

            // Only documents and lines whose HasError is set are written; a document with only a
            // document-level error shows no line entries under it.
            foreach (FCPendInvoiceCredit _doc in _supplierInvoice.DocumentsPending)
            {
                if (_doc.HasError)
                {
                    _body.AppendLine($"   Document:\t{_doc.DocumentNumber}");
                    _body.AppendLine($"   Doc. Error:\t{_doc.ErrorMessage}");

                    // DocumentLines is enumerated as object, so each line is cast to
                    // FCPendInvoiceCreditLine, and any other element type would throw
                    // InvalidCastException.
                    foreach (object _line in _doc.DocumentLines)
                    {
                        if (((FCPendInvoiceCreditLine)_line).HasError)
                        {
                            _body.AppendLine(
                                $"      Document Line:\t{((FCPendInvoiceCreditLine)_line).ProductCode}"
                            );
                            _body.AppendLine(
                                "      Line Error:\t"
                                + $"{((FCPendInvoiceCreditLine)_line).ErrorMessage}"
                            );
                        }
                    }
                }
            }

            _body.AppendLine(EMailService.BuildObtazaSupportMailBodyEnd());

            email.Body = _body.ToString();
            email.IsReadOnly = true;

            return EMailService.SendMail(email, false);
        }

        public static bool SendMartinBrowerSupportMail(FCSupplierInvoice supplierInvoice)
        {
            Email email = new Email();

            // The demo flag is read from the shared PrideLia parameter record, not from this
            // module's ParameterInfo, and chooses the demo inbox as recipient.
            if (Obtaza.PrideLia.ComponentManager.ParameterInfo.IsDemo)
            {
                email.To.Add("demo.inbox@mail.example");
            }
            else
            {
                email.To.Add("ie-customerservice@martinbrower.com");
            }

            email.Subject = CompileSubject(supplierInvoice);

            StringBuilder _body = new StringBuilder();
            _body.AppendLine($"Client Name:\t{SageApplication.CompanyName}");
            _body.AppendLine($"File Name:\t{supplierInvoice.FileName}");
            // These dates use the default ToString, so they follow the current culture's format,
            // unlike the fixed dd/MM/yyyy format in the support email.
            _body.AppendLine($"File Date:\t\t{supplierInvoice.DocumentDate}");
            _body.AppendLine($"Date Logged:\t{DateTime.Now}");

            _body.AppendLine();

            // Every query transaction is passed in, but closed or logged ones return an empty
            // string, which still adds a blank line to the body.
            foreach (FCQueryTransaction queryTransaction in supplierInvoice.QueryTransactions)
            {
                _body.AppendLine(CompileQueryTransactionDetails(queryTransaction));
            }

            _body.AppendLine();

            email.Body = _body.ToString();

            var _signature = new StringBuilder();
            _signature.AppendLine("Regards,");

            // With no default signature set (null or empty), the company name signs the email.
            if (string.IsNullOrEmpty(Settings.DefaultSignature))
            {
                _signature.AppendLine(SageApplication.CompanyName);
            }
            else
            {
                _signature.AppendLine(Settings.DefaultSignature);
            }

            email.Signature = _signature.ToString();

            // If sending fails, no query is marked logged, so the same queries go out again on the
            // next attempt.
            if (!EMailService.SendMail(email, true))
            {
                return false;
            }

            // Only the queries included in the body are stamped logged; ones already closed or
            // logged keep their existing details.
            foreach (FCQueryTransaction queryTransaction in supplierInvoice.QueryTransactions)
            {
                // This skip test matches the one in CompileQueryTransactionDetails, so exactly the
                // queries written into the body are stamped.
                if (queryTransaction.IsClosed || queryTransaction.IsLogged)
                {
                    continue;
                }

                queryTransaction.IsLogged = true;
                queryTransaction.LoggedBy = SageApplication.SageUserName;
                queryTransaction.LoggedDate = DateTime.Now;
                queryTransaction.Update();
            }

            return true;
        }

        private static string CompileSubject(FCSupplierInvoice supplierInvoice)
        {
            // With no pending queries, the subject names only the file.
            if (supplierInvoice.QueryTransactions.PendingCount == 0)
            {
                return
                    $@"Invoice File [{supplierInvoice.FileName}] - Customer Service Request";
            }

            var _shops = new System.Collections.Generic.List<string>();
            var _queryTypes = new System.Collections.Generic.List<QueryTypeEnum>();
            var _docNos = new StringBuilder();

            // Only pending queries feed the subject. Document references keep the order of the
            // queries, while shop codes and query types are de-duplicated in first-seen order. For
            // example, pending queries T 100 (shop 12, types A and B) and T 101 (shop 12, type A)
            // give "Restaurant: 12 - T 100, T 101 - A, B".
            foreach (FCQueryTransaction _qt in supplierInvoice.QueryTransactions)
            {
                if (_qt.IsPending)
                {
                    if (_docNos.Length == 0)
                    {
                        _docNos.Append($@"{_qt.DocumentType} {_qt.DocumentNumber}");
                    }
                    else
                    {
                        _docNos.Append($@", {_qt.DocumentType} {_qt.DocumentNumber}");
                    }

                    if (!_shops.Contains(_qt.ShopCode))
                    {
                        _shops.Add(_qt.ShopCode);
                    }

                    foreach (FCQueryTransactionLine _qtl in _qt.Lines)
                    {
                        if (!_queryTypes.Contains(_qtl.QueryType))
                        {
                            _queryTypes.Add(_qtl.QueryType);
                        }
                    }
                }
            }

            var _queryTypesString = new StringBuilder();
            foreach (QueryTypeEnum _qt in _queryTypes)
            {
                if (_queryTypesString.Length == 0)
                {
                    _queryTypesString.Append($@"{_qt}");
                }
                else
                {
                    _queryTypesString.Append($@", {_qt}");
                }
            }

            var _shopCodesString = new StringBuilder();
            foreach (string _s in _shops)
            {
                if (_shopCodesString.Length == 0)
                {
                    _shopCodesString.Append(_s);
                }
                else
                {
                    _shopCodesString.Append($@", {_s}");
                }
            }

            return
                $@"Restaurant: {_shopCodesString} - {_docNos} - {_queryTypesString}";
        }

        private static string CompileQueryTransactionDetails(FCQueryTransaction queryTransaction)
        {
            // Closed or already logged queries produce no text, so the email carries only queries
            // not yet reported.
            if (queryTransaction.IsClosed || queryTransaction.IsLogged)
            {
                return string.Empty;
            }

            var _body = new StringBuilder();
            _body.AppendLine("--------------------------------------------");

            _body.AppendLine(
                $@"Shop: {queryTransaction.ShopFullName} - Document No: {
                        queryTransaction.DocumentNumber
                    } - File: {queryTransaction.SupplierInvoiceFileName}"
            );

            _body.AppendLine($@"   Request Notes: {queryTransaction.QueryNotes}");

            // Writes one entry per line with its number, product and query type, followed by that
            // line's notes.
            foreach (FCQueryTransactionLine queryTransactionLine in queryTransaction.Lines)
            {
                _body.AppendLine(
                    $@"      Line #: {queryTransactionLine.LineNumber} - Product: {
                            queryTransactionLine.ProductCode
                        } - Request Type: {queryTransactionLine.QueryType.ToString()}"
                );
                _body.AppendLine($@"         Notes: {queryTransactionLine.QueryNotes}");
            }

            _body.AppendLine("--------------------------------------------");

            return _body.ToString();
        }
    }
}
