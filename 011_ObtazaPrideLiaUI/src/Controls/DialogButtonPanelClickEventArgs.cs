using System;

namespace Obtaza.PrideLia.UI.Controls
{
    /// <summary>Which button of a DialogButtonPanel was clicked.</summary>
    public class DialogButtonPanelClickEventArgs : EventArgs
    {
        private readonly DialogButtonEnum _button;

        public DialogButtonPanelClickEventArgs(DialogButtonEnum button)
        {
            _button = button;
        }

        public DialogButtonEnum Button
        {
            get { return _button; }
        }
    }
}
