namespace Obtaza.PrideLia.COVelmeria.Properties {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Obtaza.PrideLia.COVelmeria.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string excel_heading {
            get {
                return ResourceManager.GetString("excel_heading", resourceCulture);
            }
        }
        
        internal static string excel_heading_cell {
            get {
                return ResourceManager.GetString("excel_heading_cell", resourceCulture);
            }
        }
        
        internal static string excel_heading_styles {
            get {
                return ResourceManager.GetString("excel_heading_styles", resourceCulture);
            }
        }
        
        internal static string excel_worksheet_options {
            get {
                return ResourceManager.GetString("excel_worksheet_options", resourceCulture);
            }
        }
        
        internal static string HTMLReportTemplate {
            get {
                return ResourceManager.GetString("HTMLReportTemplate", resourceCulture);
            }
        }
        
        internal static string HTMLReportTemplate_GrandTotal {
            get {
                return ResourceManager.GetString("HTMLReportTemplate_GrandTotal", resourceCulture);
            }
        }
        
        internal static string HTMLReportTemplate_RowColmns {
            get {
                return ResourceManager.GetString("HTMLReportTemplate_RowColmns", resourceCulture);
            }
        }
        
        internal static string HTMLReportTemplate_RowGroupTitle {
            get {
                return ResourceManager.GetString("HTMLReportTemplate_RowGroupTitle", resourceCulture);
            }
        }
        
        internal static string HTMLReportTemplate_RowGroupTotal {
            get {
                return ResourceManager.GetString("HTMLReportTemplate_RowGroupTotal", resourceCulture);
            }
        }
        
        internal static string HTMLReportTemplate_RowGroupValue {
            get {
                return ResourceManager.GetString("HTMLReportTemplate_RowGroupValue", resourceCulture);
            }
        }

        internal static System.Drawing.Icon Icon_Edit {
            get {
                object obj = ResourceManager.GetObject("Icon_Edit", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }

        internal static System.Drawing.Icon Icon_Invoice {
            get {
                object obj = ResourceManager.GetObject("Icon_Invoice", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }

        internal static string BribeRix_MRI_Report_BS {
            get {
                return ResourceManager.GetString("BribeRix_MRI_Report_BS", resourceCulture);
            }
        }
        
        internal static string BribeRix_MRI_Report_PL {
            get {
                return ResourceManager.GetString("BribeRix_MRI_Report_PL", resourceCulture);
            }
        }

        internal static string msg_NameCannotBeLeftBlank {
            get {
                return ResourceManager.GetString("msg_NameCannotBeLeftBlank", resourceCulture);
            }
        }
        
        internal static string msg_TitleCannotBeLeftBlank {
            get {
                return ResourceManager.GetString("msg_TitleCannotBeLeftBlank", resourceCulture);
            }
        }
        
        internal static System.Drawing.Icon StatusIcon_Database {
            get {
                object obj = ResourceManager.GetObject("StatusIcon_Database", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }

        internal static System.Drawing.Icon Symbol_Add {
            get {
                object obj = ResourceManager.GetObject("Symbol_Add", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }

        internal static System.Drawing.Icon Symbol_Delete {
            get {
                object obj = ResourceManager.GetObject("Symbol_Delete", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }

        internal static System.Drawing.Icon Symbol_Refresh {
            get {
                object obj = ResourceManager.GetObject("Symbol_Refresh", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
    }
}
