namespace Obtaza.PrideLia.DTS {
    /// <summary>
    /// 'LorreVex Auto-Import' resource Key. Will be used when, for some reason, 
    /// the resource file cannot be read.
    /// </summary>
    public class AutoImportDefaults {
        /// <summary>
        /// This is always the same for all Shops
        /// </summary>
        public const string DEF_McDVPNUserDomain = "calvilin";

        /// <summary>
        /// This is common to all you may find "XX"
        /// </summary>
        public const string DEF_McDVPNUserName = "ie-0XX";

        /// <summary>
        /// Default password is obsolete. 
        /// Information moved to the 'SysParameter' table in September 2014
        /// </summary>
        public const string DEF_McDVPNUserPassword = "OBSOLETE";

        /// <summary>
        /// This is common to all you may find "XX"
        /// </summary>
        public const string DEF_McDVPNIPAddress = @"\\10.8.XX.1\c$";

        /// <summary>
        /// The default Cashbox interface account code. In mid 2014, this code was
        /// used in all shops. Information moved to the 'SysParameter' table
        /// in September 2014
        /// </summary>
        public const string DEF_CashIntegrationCode = "ICAFNI";

        /// <summary>
        /// Default is Euro. May change in the future
        /// </summary>
        public const string DEF_CashIntegrationCurrency = "EUR";

        /// <summary>
        /// Always the same
        /// </summary>
        public const string DEFSHOP_McDVPNDataFolder = "Rdsdata";

        /// <summary>
        /// This DBF file has informaiton about each of the Post Off/Close 
        /// 'triggers' for all 'area' cash count froms.
        /// </summary>
        public const string DEFSHOP_McDVPNSalesFileName = "CSHICAP0.dbf";

        /// <summary>
        /// This DBF File has information about the Area count forms and calculates
        /// the variances between cashed and counted, detailing by payment type.
        /// </summary>
        public const string DEFSHOP_McDVPNCashFileName = "CSHDPTP0.dbf";
      
        /// <summary>
        /// Fallback values for use when the resource file cannot be read.
        /// </summary>
        public AutoImportDefaults() { }
    }
}
