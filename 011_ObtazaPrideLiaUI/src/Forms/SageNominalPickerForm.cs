using System.Windows.Forms;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.SageLink.ObjectStore.NominalLedger;

namespace Obtaza.PrideLia.UI.Forms
{
    /// <summary>Lists the Sage nominal codes; OK returns DialogResult.OK with the chosen one in SelectedNominal.</summary>
    public class SageNominalPickerForm : ContentFormBase
    {
        private readonly SageNominalCodeGrid _grid = new SageNominalCodeGrid();
        private NominalCodeRecord _selectedNominal;

        public SageNominalPickerForm()
        {
            _grid.Dock = DockStyle.Fill;
            mainContainerPanel.Controls.Add(_grid);
            dialogButtonPanel.ButtonLayout = DialogButtonPanelLayoutEnum.OkCancel;
            dialogButtonPanel.ButtonClick += new ButtonClickEventHandler(dialogButtonPanel_ButtonClick);
        }

        public NominalCodeRecord SelectedNominal
        {
            get { return _selectedNominal; }
        }

        public void InitializeForm()
        {
            InitializeForm("Select a Sage Nominal Code", ComponentManager.GetScreenSize(ComponentManager.ScreenSizeEnum.Small));
            _grid.InitializeGrid();
        }

        private void dialogButtonPanel_ButtonClick(object sender, DialogButtonPanelClickEventArgs e)
        {
            if (e.Button != DialogButtonEnum.Ok) return;
            if (_grid.CurrentNominal == null) throw new System.Exception(ErrorMessages.Grid_NoItemSelected("nominal code"));
            _selectedNominal = _grid.CurrentNominal;
            DialogResult = DialogResult.OK;
        }
    }
}
