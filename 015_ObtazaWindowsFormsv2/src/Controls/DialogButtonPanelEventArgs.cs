/*
 * Carries a dialog result to the handlers of a button panel event, converting whatever object the
 * sender passes into a DialogResult.
 */
using System;
using System.Windows.Forms;

// ReSharper disable once CheckNamespace
namespace Obtaza.Windows.Forms.v2.Controls
{
    public class DialogButtonPanelEventArgs : EventArgs
    {
        public DialogButtonPanelEventArgs(object result)
        {
            try
            {
                // A null, or an object that does not unbox to DialogResult, throws here, and the
                // catch falls back to None.
                _result = (DialogResult)result;
            }
            catch (Exception)
            {
                _result = DialogResult.None;
            }
        }

        private readonly DialogResult _result;

        public DialogResult Result
        {
            get { return _result; }
        }

        /// <summary>
        /// Matches the name of the Result property, for code that refers to it by string.
        /// </summary>
        public const string FIELD_Result = "Result";
    }
}
