/*
 * Supplies the fixed text shown on each setup wizard page, with one static method per page,
 * running from the welcome page through the shop, retail, franchise and path settings to the
 * finish page. Each method passes its text through String.Format with Environment.NewLine as
 * argument {0}, so a {0} in the text becomes the platform's line break. Because of this, any
 * literal brace added to a text must be doubled as {{ or }}, or String.Format throws a
 * FormatException.
 */
using System;

namespace Obtaza.PrideLia.Resources
{
    public class WizardMessages
    {
        public static String WelcomePage()
        {
            return String.Format("This wizard will help you to set-up all required parameters for the correct functioning " +
                "of the PrideLiaions application." ,
                Environment.NewLine);
        }

        public static String ShopSettingsDescription()
        {
            return String.Format("Specify Restaurant Code, Name and related Sage Department for each Restaurant you would like " +
                "to maintain using this application. Please note that at least one Restaurant has to be set-up to continue." ,
                Environment.NewLine);
        }

        public static String RetailSageSettingsDescription()
        {
            // The {0} splits the text in two, so the hint about the insertion row appears on its
            // own line below the Sage code instructions.
            return String.Format("Specify Sage Nominal Code and Sage Tax Code for each 'Sales' transaction listed and a Sage Bank Account for each " +
                "'Receipt' transaction listed.{0}Use the top insertion row to add new transactions if needed.",
                Environment.NewLine);
        }

        public static String RetailAutoImportSettingsDescription()
        {
            return String.Format("Specify whether you want to enable the automated import and if you require to include the cash sheet report to split cash lodgements.",
                Environment.NewLine);
        }

        public static String RetailPathsSettingsDescription()
        {
            return String.Format("Specify the default locations that will be used by the application to locate file to import " +
                "(Import Path), to archive imported files (Archive Path), to save generated reports (Report Path) and to store " +
                "log files (Log Path).",
                Environment.NewLine);
        }

        public static String FranchiseSageSettingsDescription()
        {
            // As on the retail Sage page, {0} puts the insertion-row hint on its own line, and the
            // tax settings text that follows does the same.
            return String.Format("Specify Sage Nominal Code for each product contained on Central Billing Invoice file.{0}Use the top insertion row to add new products if needed.",
                Environment.NewLine);
        }

        public static String FranchiseSageTaxSettingsDescription()
        {
            return String.Format("Specify Sage Tax Codes for each tax rate contained on Central Billing Invoice file.{0}Use the top insertion row to add new tax codes if needed.",
                Environment.NewLine);
        }

        public static String FranchisePathsSettingsDescription()
        {
            // This text matches RetailPathsSettingsDescription word for word, but it is a separate
            // literal, so a wording change must be made in both methods if the two pages are to
            // stay alike.
            return String.Format("Specify the default locations that will be used by the application to locate file to import " +
                "(Import Path), to archive imported files (Archive Path), to save generated reports (Report Path) and to store " +
                "log files (Log Path).",
                Environment.NewLine);
        }

        public static String FinishPage()
        {
            return String.Format("Congratulations! You have successfully set-up the application's parameters, " +
                "click on finish to save the parameters and start-up the application.",
                Environment.NewLine);
        }
    }
}
