/*
 * Stores user-interface captions, keyed by a control name and an optional container. The static
 * GetLabel and SetLabel each load the matching rows, add a new row when none is found, and save.
 * GetLabel writes the default caption on first use, so later calls read the stored text.
 */
using System;
using System.ComponentModel;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.PersistentObjects;

namespace Obtaza.PrideLia.BusinessObjects
{
    public class SysUILabels : PersistentSysUILabelCollection<SysUILabel>
    {

        public SysUILabels()
            : base(SageL50Shell.Core.Component.DataServer)
        { }

        protected override object AddNewCore()
        {
            SysUILabel _obj = (SysUILabel)base.AddNewCore();
            // Marked Added so that Update inserts the new row.
            _obj.RowState = System.Data.DataRowState.Added;
            return _obj;
        }

        public bool Load(string uiName, string uiContainer)
        {
            string _cmdText = "select * from {0} where {1}='{2}' and {3}='{4}'";
            // Both values go inside quotes, so each quote in them is doubled first.
            return this.Load(this.PrepareTextCommand(string.Format(_cmdText, this._tableName, "UIName", EscapeSql(uiName), "UIContainer", EscapeSql(uiContainer))));
        }

        private static string EscapeSql(string value)
        {
            // For example, "Shop's" becomes "Shop''s"; null is passed through as null.
            return value == null ? null : value.Replace("'", "''");
        }

        public static string GetLabel(string uiName, string defaultLabel)
        {
            // With no container given, an empty container is used, so these labels are stored
            // under an empty UIContainer.
            return GetLabel(uiName, string.Empty, defaultLabel);
        }

        public static string GetLabel(string uiName, string uiContainer, string defaultLabel)
        {
            if (string.IsNullOrEmpty(uiName))
                throw new Exception("User Interface name cannot be empty!");

            if (string.IsNullOrEmpty(defaultLabel))
                throw new Exception("User Interface default caption cannot be empty!");

            SysUILabels _labels = new SysUILabels();
            // When nothing matches, the default caption is saved at once, so it is found on the
            // next call and can then be changed with SetLabel.
            if (!_labels.Load(uiName, uiContainer))
            {
                SysUILabel _label = _labels.AddNew();
                    _label.UIName = uiName;
                    _label.UIContainer = uiContainer;
                    _label.UILabel = defaultLabel;
                _label.Update();
            }
            return _labels.First.UILabel;
        }

        public static void SetLabel(string uiName, string uiContainer, string label)
        {
            if (string.IsNullOrEmpty(uiName))
                throw new Exception("User Interface name cannot be empty!");

            if (string.IsNullOrEmpty(label))
                throw new Exception("User Interface caption cannot be empty!");

            SysUILabels _labels = new SysUILabels();
            // Either adds a new row with the caption or changes the caption of the first match;
            // both cases are saved by the single Update below.
            if (!_labels.Load(uiName, uiContainer))
            {
                SysUILabel _label = _labels.AddNew();
                _label.UIName = uiName;
                _label.UIContainer = uiContainer;
                _label.UILabel = label;
            }
            else
                _labels.First.UILabel = label;
            _labels.First.Update();
        }
    }
}
