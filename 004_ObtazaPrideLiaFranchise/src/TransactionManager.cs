/*
 * Reapplies the current department, tax and nominal mappings to pending invoice/credit lines
 * through five SQL updates run in one data server transaction. It first resets lines that have no
 * original nominal code to 'NA' and copies each shop's department onto its lines. It then fills
 * tax codes still set to '-1', and fills 'NA' nominal codes first from the product mapping and
 * then from the product's category. Any failure rolls back all steps and rethrows.
 */
using static SageL50Shell.Core.Component;
using System;
using System.Text;

namespace Obtaza.PrideLia.Franchise
{
    public class TransactionManager
    {
        public static void RefreshPeningMapping()
        {
            try
            {
                DataServer.BeginTransaction();

                // clear old settings
                var _nomCodeSb = new StringBuilder();
                // Setting 'NA' is what lets the two nominal updates below pick these lines up;
                // lines that came with an original nominal code keep their values.
                _nomCodeSb.AppendLine(
                    @"update [FCPendInvoiceCreditLine] set SageNominalCode = 'NA', SageNominalDescr = 'NA' where OriginalSageNominalCode=''"
                );
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(_nomCodeSb.ToString()).ExecuteNonQuery();

                // re-update pending document lines with latest mapping settings
                _nomCodeSb = new StringBuilder();
                // Sets the department on every pending line whose document joins to a shop,
                // overwriting any earlier value.
                _nomCodeSb.AppendLine(
                    @"UPDATE SysShop INNER JOIN (FCPendInvoiceCredit INNER JOIN FCPendInvoiceCreditLine ON FCPendInvoiceCredit.InvoiceCreditID = FCPendInvoiceCreditLine.InvoiceCreditID) ON SysShop.ShopID = FCPendInvoiceCredit.ShopID SET FCPendInvoiceCreditLine.SageDepartment = [SysShop].[SageDepartment]"
                );
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(_nomCodeSb.ToString()).ExecuteNonQuery();

                // re-update tax codes
                _nomCodeSb = new StringBuilder();
                // Only lines still holding '-1' get the mapped code; a line whose TaxMappingID
                // matches no tax code row keeps '-1'.
                _nomCodeSb.AppendLine(
                    @"UPDATE FCTaxCode INNER JOIN FCPendInvoiceCreditLine ON FCTaxCode.TaxCodeID = FCPendInvoiceCreditLine.TaxMappingID SET FCPendInvoiceCreditLine.SageTaxCode = [FCTaxCode].[SageTaxCode] where FCPendInvoiceCreditLine.SageTaxCode='-1'"
                );
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(_nomCodeSb.ToString()).ExecuteNonQuery();

                // re-update nominal codes
                _nomCodeSb = new StringBuilder();
                // Product codes are applied first and only when non-empty, so a product mapping
                // wins over its category's. Lines whose product has a blank code stay 'NA' for the
                // next step, and so does a line whose product has no matching category row,
                // because of the inner join.
                _nomCodeSb.AppendLine(
                    @"UPDATE [FCProductCategory] "
                );
                _nomCodeSb.AppendLine(
                    @"INNER JOIN ([FCProduct] INNER JOIN [FCPendInvoiceCreditLine] ON [FCProduct].ProductID = [FCPendInvoiceCreditLine].ProductMappingID) "
                );
                _nomCodeSb.AppendLine(
                    @"ON [FCProductCategory].ProductCategoryID = [FCProduct].ProductCategoryID "
                );
                _nomCodeSb.AppendLine(
                    @"SET [FCPendInvoiceCreditLine].SageNominalCode = [FCProduct].SageNominalCode, [FCPendInvoiceCreditLine].SageNominalDescr = [FCProduct].SageNominalDescr "
                );
                _nomCodeSb.AppendLine(
                    @"WHERE [FCProduct].SageNominalCode <> ''"
                );
                _nomCodeSb.AppendLine(
                    "AND\t[FCPendInvoiceCreditLine].SageNominalCode='NA'"
                );
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(_nomCodeSb.ToString()).ExecuteNonQuery();


                // Because the product step already replaced 'NA' on the lines it mapped, this
                // category step fills only those left. Lines matching no product or category stay
                // 'NA'.
                _nomCodeSb = new StringBuilder();
                _nomCodeSb.AppendLine(
                    @"UPDATE [FCProductCategory] "
                );
                _nomCodeSb.AppendLine(
                    @"INNER JOIN ([FCProduct] INNER JOIN [FCPendInvoiceCreditLine] ON [FCProduct].ProductID = [FCPendInvoiceCreditLine].ProductMappingID) "
                );
                _nomCodeSb.AppendLine(
                    @"ON [FCProductCategory].ProductCategoryID = [FCProduct].ProductCategoryID "
                );
                _nomCodeSb.AppendLine(
                    @"SET [FCPendInvoiceCreditLine].SageNominalCode = [FCProductCategory].SageNominalCode, [FCPendInvoiceCreditLine].SageNominalDescr = [FCProductCategory].SageNominalDescr "
                );
                _nomCodeSb.AppendLine(
                    @"WHERE [FCPendInvoiceCreditLine].SageNominalCode='NA'"
                );
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(_nomCodeSb.ToString()).ExecuteNonQuery();

                // Commits only after all five updates have succeeded.
                DataServer.Commit();
            }
            catch (Exception)
            {
                // Undoes every update made in this call, then rethrows so the caller sees the
                // failure.
                DataServer.Rollback();
                throw;
            }
        }
    }
}
