/*
 * Hosts reports as closable tabs, each page holding one ReportViewControl built from a
 * ReportCriteria by AddReport, and exports them as SpreadsheetML workbooks. The public
 * ExportToExcel chooses which tab views to export from the options, the private overloads pick a
 * free timestamped file name, and ExportToXML runs each grid through the Xceed exporter via a
 * temporary file, inserting heading styles, a heading block and worksheet options from resources.
 * When several views share one file, the first view's document is the base workbook and the other
 * views' worksheets are spliced in after its worksheet by string replacement. InitializeControl
 * must run first so the tab close button is wired. Every page is assumed to hold a
 * ReportViewControl as its first control, which AddReport guarantees.
 */
using System;
using System.Collections.Generic;
using System.Text;
using DevExpress.XtraTab;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.Windows.Forms;
using DevExpress.Utils;
using System.IO;
using System.Xml;
using Xceed.Grid.Exporting;
using Obtaza.CodeBase;
using System.Diagnostics;
using System.Web;

namespace Obtaza.PrideLia.COVelmeria.Controls
{
    #region ReportBookControl

    internal class ReportBookControl : XtraTabControl
    {
        #region Event Handlers

        /// <summary>
        /// Wired by InitializeControl; the selected page is removed only after the user confirms,
        /// and any error is shown in the error form instead of being rethrown.
        /// </summary>
        void ReportBookControl_CloseButtonClick(object sender, EventArgs e)
        {
            try
            {
                if (this.SelectedTabPage == null)
                {
                    return;
                }

                if (!MyMessageBox.IsConfirmed(String.Format(
                    "Are you sure you want to close this report: [{0}]?",
                    this.SelectedTabPage.Text)))
                {
                    return;
                }

                this.TabPages.Remove(this.SelectedTabPage);
            }
            catch (Exception error)
            {
                AdvancedErrorMessageForm.HandleHerror(error.Message);
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Wraps a single view in a list so single and multi-view exports share one path; with one
        /// view, the file is named after that view's criteria.
        /// </summary>
        private String ExportToExcel(ReportViewControl reportView, ExcelExportOptions options)
        {
            List<ReportViewControl> reportViews = new List<ReportViewControl>();
            reportViews.Add(reportView);
            return ExportToExcel(reportViews, options);
        }

        /// <summary>
        /// Returns the full path of the written file and throws when the list is empty.
        /// </summary>
        private String ExportToExcel(List<ReportViewControl> reportViews, ExcelExportOptions options)
        {
            if (reportViews.Count == 0)
            {
                throw new Exception("There is no report to export!");
            }

            ReportViewControl reportView = reportViews[0];

            // The timestamp prefix has the form yyyyMMdd_HHmmss, so file names sort by creation
            // time.
            string today = DateTime.Now.ToString("yyyyMMdd_HHmmss");

            // A single view supplies its own ExcelFileNameBase; a combined workbook uses the
            // FileBaseName from the options instead.
            if (reportViews.Count == 1)
            {
                today = String.Format("{0}_{1}.xml", today, reportView.TheReportCriteria.ExcelFileNameBase);
            }
            else
            {
                today = String.Format("{0}_{1}.xml", today, options.FileBaseName);
            }

            String fileExcel = MyFile.Join(options.ReportFolder, today);
            // If "stamp_Base.xml" exists, the loop tries "stamp_Base (2).xml", then "(3)" and so
            // on; each candidate is rebuilt from the unsuffixed name, so suffixes never pile up.
            for (int n = 2; File.Exists(fileExcel); n++)
            {
                fileExcel = MyFile.Join(options.ReportFolder, String.Format("{0} ({1}).xml",
                    Path.GetFileNameWithoutExtension(today), n));
            }

            // One exporter with these settings is reused for every view, so all sheets get the
            // same cell and style treatment.
            ExcelExporter exporter = new ExcelExporter();

            exporter.CellDataFormat = CellDataFormat.Formula;
            exporter.IncludeColumnHeaders = true;
            exporter.IncludeGridStyles = true;

            StringBuilder worksheetExtra = new StringBuilder();            

            // The buffer starts with the first worksheet's closing tag, because that tag is later
            // replaced by this whole buffer, which restores the tag and appends the extra sheets
            // after it.
            worksheetExtra.AppendLine("</ss:Worksheet>");

            // The first view's full document supplies the workbook shell and styles; the other
            // views contribute only their first Worksheet element.
            XmlDocument xmlDoc = ExportToXML(exporter, reportView, options);

            List<string> workSheetNames = new List<string>();
            // The first sheet's name is recorded so that later sheets cannot reuse it.
            workSheetNames.Add(GetWorksehetName(reportView, options));

            foreach (ReportViewControl ctrl in reportViews)
            {
                // The first view is skipped by reference, since it is already the base document.
                if (ctrl == reportViews[0])
                {
                    continue;
                }

                XmlNode aWorkSheet = ExportToXML(exporter, ctrl, options).GetElementsByTagName("ss:Worksheet")[0];

                // A duplicate name gets a counter suffix: if "Sales" is taken, the loop tries
                // "Sales (2)", then "Sales (3)", until the name is unused.
                int i = 2;
                string worksheetName = GetWorksehetName(ctrl, options);

                string prefix = worksheetName;
                while(workSheetNames.Contains(worksheetName))
                {
                    worksheetName = String.Format("{0} ({1})", prefix, i++);                    
                }
                workSheetNames.Add(worksheetName);


                // The exporter names each sheet "Sheet1", so that literal is swapped for the
                // unique name. The name is HTML-encoded because it goes into an XML attribute.
                worksheetExtra.AppendLine(aWorkSheet.OuterXml.Replace(
                    "<ss:Worksheet ss:Name=\"Sheet1\"",
                    String.Format("<ss:Worksheet ss:Name=\"{0}\"", HttpUtility.HtmlEncode(worksheetName))));
            }

            string s = xmlDoc.OuterXml;
            // Replace does not rescan the text it inserts, so the closing tags inside the spliced
            // sheets are left alone.
            s = s.Replace("</ss:Worksheet>", worksheetExtra.ToString());

            // This runs after splicing, when the extra sheets are already renamed, so only the
            // base sheet still carries the "Sheet1" name.
            s = s.Replace(
                "<ss:Worksheet ss:Name=\"Sheet1\">",
                String.Format("<ss:Worksheet ss:Name=\"{0}\">", HttpUtility.HtmlEncode(GetWorksehetName(reportView, options))));

            File.WriteAllText(fileExcel, s);

            return fileExcel;
        }

        /// <summary>
        /// The sheet name comes from either the shop or the default criteria text. It keeps at most
        /// the first 31 characters, and each of : \ / ? * [ ] becomes '_'; for example, "Q1/Q2
        /// [North]" becomes "Q1_Q2 _North_".
        /// </summary>
        private string GetWorksehetName(ReportViewControl ctrl, ExcelExportOptions options)
        {
            string name = ctrl.TheReportCriteria.GetExcelSheetName();

            if (options.ExcelSheetName == ExcelExportOptions.ExcelSheetNameEnum.Shop)
            {
                name = ctrl.TheReportCriteria.GetExcelSheetNameShop();
            }

            StringBuilder s;

            if (name.Length <= 31)
            {
                s = new StringBuilder(name);
            }
            else
            {
                // This constructor copies 31 characters starting at index 0, which truncates the
                // name.
                s = new StringBuilder(name, 0, 31, 31);
            }

            for(int i = 0;i<s.Length;i++)
            {
                if (s[i] == ':' || s[i] == '\\' ||
                    s[i] == '/' || s[i] == '?' ||
                    s[i] == '*' || s[i] == '[' ||
                    s[i] == ']')
                {
                    s[i] = '_';
                }
            }

            return s.ToString();
        }

        /// <summary>
        /// The grid is exported to a temporary file and the raw text is edited before it is parsed.
        /// Heading styles go before "&lt;/Styles&gt;", the heading block before the first
        /// "&lt;ss:Row&gt;", and the worksheet options before "&lt;/ss:Worksheet&gt;". The result
        /// is loaded as an XmlDocument and the temporary file is deleted.
        /// </summary>
        private XmlDocument ExportToXML(ExcelExporter exporter, ReportViewControl ctrl, 
            ExcelExportOptions options)
        {
            string tempFile = Path.GetTempFileName();

            exporter.Export(ctrl.TheGrid, tempFile);
            string xmlContent = File.ReadAllText(tempFile);

            // Modify the styles part of XML structure

            int position = xmlContent.IndexOf("</Styles>");
            // IndexOf returns -1 when the tag is missing, and this check skips the insertion in
            // that case (and also at position 0).
            if (position > 0)
            {
                xmlContent = xmlContent.Insert(position, Properties.Resources.excel_heading_styles);
            }

            // The heading and worksheet options are added only when a row tag exists; otherwise
            // the exported file is loaded unchanged.
            position = xmlContent.IndexOf("<ss:Row>");
            if (position > 0)
            {
                String headingSection = Properties.Resources.excel_heading;
                // The description is HTML-encoded because it becomes XML text.
                headingSection = headingSection.Replace("[$REPORT_DESCRIPTION$]", 
                    HttpUtility.HtmlEncode(ctrl.TheReportCriteria.CriteriaHeadingDescription));

                StringBuilder sbCells = new StringBuilder();

                // One filler heading cell is added for each grid column after the first two; a
                // 5-column grid gets 3.
                for (int i = 2; i < ctrl.TheGrid.Columns.Count; i++)
                {
                    sbCells.AppendLine(Properties.Resources.excel_heading_cell);
                }

                headingSection = headingSection.Replace("[$REPORT_EMPTY_ROWS$]", sbCells.ToString());

                xmlContent = xmlContent.Insert(position, headingSection);

                // The search runs on the text after the heading insertion, so the offset matches
                // the current content.
                int pos2 = xmlContent.IndexOf("</ss:Worksheet>");

                if (pos2 > 0)
                {
                    // [$ORIENTATION$] is replaced with the enum name of PrintPageOrientation.
                    xmlContent = xmlContent.Insert(pos2, Properties.Resources.excel_worksheet_options.Replace(
                        "[$ORIENTATION$]", options.PrintPageOrientation.ToString()));
                }

                // Save the above changes
                File.WriteAllText(tempFile, xmlContent);
            }

            XmlDocument xml = new XmlDocument();
            // With no resolver, loading fetches no external DTDs or entities.
            xml.XmlResolver = null;
            xml.Load(tempFile);
            File.Delete(tempFile);

            return xml;
        }

        #endregion

        #region Public members

        /// <summary>
        /// Call this once, before use: it shows close buttons in the header and subscribes the
        /// confirm-and-close handler, and a second call would subscribe that handler again.
        /// </summary>
        public void InitializeControl()
        {
            this.ClosePageButtonShowMode = ClosePageButtonShowMode.InTabControlHeader;
            CloseButtonClick += new EventHandler(ReportBookControl_CloseButtonClick);

            this.MultiLine = DefaultBoolean.True;
        }

        /// <summary>
        /// Building the report happens inside the view's InitializeControl. The page is added and
        /// selected before RefreshControl binds the grid, and the page title is the criteria
        /// description.
        /// </summary>
        public void AddReport(ReportCriteria criteria)
        {
            ReportViewControl rptView = new ReportViewControl();
            rptView.Dock = System.Windows.Forms.DockStyle.Fill;
            rptView.InitializeControl(criteria);
            
            XtraTabPage page = new XtraTabPage();
            page.ShowCloseButton = DefaultBoolean.True;
            page.Controls.Add(rptView);
            page.Text = criteria.CriteriaDescription;

            this.TabPages.Add(page);
            this.SelectedTabPage = page;
            
            rptView.RefreshControl();
        }

        /// <summary>
        /// Returns null when no tab is selected; otherwise it casts the page's first control, which
        /// AddReport always makes the report view.
        /// </summary>
        public ReportViewControl SelectedReport
        {
            get
            {
                if (this.SelectedTabPage == null)
                {
                    return null;
                }

                return (ReportViewControl)this.SelectedTabPage.Controls[0];
            }
        }

        /// <summary>
        /// SelectedOnly writes one file, AllAsSingleFile writes one workbook with a sheet per tab
        /// in tab order, and AllAsMultipleFiles writes one file per tab. Any other option throws.
        /// The after-export action then runs on the collected paths.
        /// </summary>
        public void ExportToExcel(ExcelExportOptions options)
        {
            if (this.TabPages.Count == 0)
            {
                throw new Exception("There is no report to export!");
            }

            List<string> outFiles = new List<string>();
            
            if (options.ExportReports == ExcelExportOptions.ExportReportsEnum.SelectedOnly)
            {
                if (this.SelectedTabPage == null)
                {
                    throw new Exception("There is no selected report to export!");
                }

                String outFile = ExportToExcel((ReportViewControl)this.SelectedTabPage.Controls[0], options);
                outFiles.Add(outFile);
            }
            else if(options.ExportReports == ExcelExportOptions.ExportReportsEnum.AllAsSingleFile)
            {
                List<ReportViewControl> reports = new List<ReportViewControl>();

                // The tabs are collected in tab order, so the first tab becomes the base workbook
                // and keeps the first sheet.
                foreach (XtraTabPage page in this.TabPages)
                {
                    reports.Add((ReportViewControl)page.Controls[0]);
                }

                String outFile = ExportToExcel(reports, options);
                outFiles.Add(outFile);       
            }
            else if (options.ExportReports == ExcelExportOptions.ExportReportsEnum.AllAsMultipleFiles)
            {
                foreach (XtraTabPage page in this.TabPages)
                {
                    String outFile = ExportToExcel((ReportViewControl)page.Controls[0], options);
                    outFiles.Add(outFile);
                }
            }
            else
            {
                throw new Exception(String.Format(
                    "Invalid Export Reports Option: {0}",
                    options.ExportReports));
            }

            if (options.AfterExportAction == ExcelExportOptions.AfterExportActionEnum.OpenFile)
            {
                // Each output file is opened in turn.
                foreach (String outFile in outFiles)
                {
                     OpenXMLExcelFileService.OpenFile(outFile);
                }
            }
            else if (options.AfterExportAction == ExcelExportOptions.AfterExportActionEnum.OpenFileContainingFolder)
            {
                if (outFiles.Count > 0)
                {
                    // Explorer is opened with the first output file selected.
                    Process.Start("explorer.exe", String.Format("/select,{0}", outFiles[0]));
                }
                else
                {
                    Process.Start("explorer.exe", String.Format("/select,{0}", 
                        options.ReportFolder));
                }
            }
            else
            {
                // {1} is the file count, {0} a newline and {2} the folder; for example, "3 File(s)
                // have been generated at the following location:" followed by the folder path.
                MyMessageBox.Show(String.Format(
                    "{1} File(s) have been generated at the following location:{0}{0}{2}",
                    Environment.NewLine, outFiles.Count, options.ReportFolder));
            }
        }

        #endregion
    }

    #endregion
}
