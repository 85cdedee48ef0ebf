/*
 * Shows a pie chart beside a filter panel and fills the chart from a DataTable. Derived controls
 * call InitializeControl once to set up the filter and relay its refresh clicks as this control's
 * RefreshClick event. They then call InitializeChart with a table whenever data is loaded.
 * InitializeChart styles the chart and gets a new series from AddPieSerie, which clears the first
 * chart's series, so every call replaces what was shown before.
 */
using System;
using DevExpress.XtraEditors;
using Xceed.Chart.Core;
using System.Drawing;
using Xceed.Chart.Utilities;
using System.Data;
using Xceed.Chart.GraphicsCore;

namespace Obtaza.PrideLia.UI.Controls
{
    public partial class ChartControlBase : UserControlBase
    {
        #region Events
        /// <summary>
        /// Raised when the filter control's refresh is clicked, once InitializeControl has wired
        /// the relay.
        /// </summary>
        public event RefreshClickEventHandler RefreshClick;

        protected void OnRefreshClick()
        {
            // With no subscribers the event is null, so the check avoids a null invocation.
            if (RefreshClick != null)
            {
                RefreshClick(this, EventArgs.Empty);
            }
        }
        #endregion

        #region Protected Methods
        public ChartControlBase()
        {
            InitializeComponent();
        }
        protected void InitializeControl(bool showComboBox)
        {
            this.chartFilterControl1.InitializeControl(showComboBox);
            // Each call adds another handler, so calling this twice raises RefreshClick twice per
            // click.
            this.chartFilterControl1.RefreshClick += new RefreshClickEventHandler(chartFilterControl1_RefreshClick);
        }
        #endregion
        #region Private Methods
        void chartFilterControl1_RefreshClick(object sender, EventArgs e)
        {
            OnRefreshClick();
        }
        #endregion

        #region Protected Methods
        protected void InitializeChart(DataTable tbl, string serieName, string valueFieldName, string descriptionFieldName)
        {
            this.chartControl1.Font = new Font("Arial", 9f, FontStyle.Bold);
            this.chartControl1.ForeColor = Color.DarkRed;

            this.chartControl1.Legends[0].Mode = LegendMode.Disabled;

            //Background Color
            this.chartControl1.Background.FillEffect.SetGradient(GradientStyle.Horizontal, GradientVariant.Variant1, Color.LightSteelBlue, Color.SteelBlue);

            PieSeries serie = this.AddPieSerie(serieName, Color.DarkRed);

            foreach (DataRow row in tbl.Rows)
            {
                // Each row gives one slice: the value column must convert to double, and the
                // description column becomes the slice label.
                serie.Add(Convert.ToDouble(row[valueFieldName]), row[descriptionFieldName].ToString());

                // One detachment of 5 is added per slice, so the detachment list stays
                // index-aligned with the values.
                serie.Detachments.Add(5);
            }

            this.chartControl1.Refresh();
        }

        private PieSeries AddPieSerie(String serieName, Color pieBorderColor)
        {
            this.chartControl1.Charts[0].MarginMode = MarginMode.AdjustCharts;

            // Clearing first means only the series created here is shown, and data from an earlier
            // InitializeChart call is dropped.
            this.chartControl1.Charts[0].Series.Clear();

            PieSeries pieSerie = (PieSeries)this.chartControl1.Charts[0].Series.Add(SeriesType.Pie);
            pieSerie.Name = serieName;

            // Configure the DataLabels
            pieSerie.DataLabels.Mode = DataLabelsMode.Every;
            // Each data label shows the slice description followed by its percentage in brackets.
            pieSerie.DataLabels.Format = " <label> [<percent>] ";

            pieSerie.LabelMode = PieLabelMode.OutsideCircle;

            pieSerie.DataLabels.ArrowLength = 0;
            pieSerie.DataLabels.Text.Font = new Font("Verdana", 8.0f, FontStyle.Bold);
            pieSerie.DataLabels.Text.StringFormat.Alignment = StringAlignment.Center;
            pieSerie.DataLabels.Text.StringFormat.LineAlignment = StringAlignment.Center;
            pieSerie.DataLabels.Text.FillEffect.Color = Color.DarkBlue;
            pieSerie.DataLabels.Text.Backplane.Style = BackplaneStyle.Rectangle;

            pieSerie.PercentValueFormatting.Format = ValueFormat.Numeric;

            pieSerie.BeginAngle = 0; //Start the piechart at midnight
            pieSerie.ClockwiseDirection = true;
            pieSerie.PieBorder.Color = pieBorderColor;
            pieSerie.PieStyle = PieStyle.Pie3D;
            pieSerie.PieEdgePercent = 15;

            pieSerie.Appearance.LineMode = AppearanceLineMode.DefaultLineAppearance;
            pieSerie.Appearance.FillMode = AppearanceFillMode.DefaultFillAppearance;

            return pieSerie;
        }
        #endregion
    }
}
