// Stand-in for the commercial DevExpress control library, built on Windows Forms:
// the editors (text, memo, button, combo, radio group and look-up), each a Windows Forms
// TextBox, ComboBox or RadioButtons (plus buttons) inside a control that keeps its EditValue.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Popup;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>An editor: holds EditValue and raises EditValueChanged when it changes.</summary>
    public abstract class BaseEdit : Control
    {
        private object _editValue;
        private readonly RepositoryItem _properties;

        protected BaseEdit(RepositoryItem properties)
        {
            _properties = properties;
            _properties.Appearance = new AppearanceObject(this);
            _properties.Owner = this;
        }

        protected RepositoryItem PropertiesCore { get { return _properties; } }

        [Bindable(true)]
        public virtual object EditValue
        {
            get { return _editValue; }
            set
            {
                if (Equals(_editValue, value)) return;
                _editValue = value;
                ShowEditValue();
                OnEditValueChanged(EventArgs.Empty);
            }
        }

        public event EventHandler EditValueChanged;

        protected virtual void OnEditValueChanged(EventArgs e) { if (EditValueChanged != null) EditValueChanged(this, e); }

        /// <summary>Sets the value without showing it again (when it comes from what the user typed).</summary>
        internal void SetEditValueFromInput(object value)
        {
            if (Equals(_editValue, value)) return;
            _editValue = value;
            OnEditValueChanged(EventArgs.Empty);
        }

        /// <summary>Shows EditValue in the editor's controls.</summary>
        protected abstract void ShowEditValue();

        /// <summary>Shows a change of the editor's Properties.</summary>
        protected internal virtual void OnPropertiesChanged() { }
    }

    public class TextEdit : BaseEdit
    {
        internal readonly TextBox _box;
        private bool _showing;

        public TextEdit() : this(new RepositoryItemTextEdit()) { }

        protected TextEdit(RepositoryItemTextEdit properties) : base(properties)
        {
            _box = new TextBox { Dock = DockStyle.Fill };
            _box.TextChanged += (s, e) => { if (!_showing) { SetEditValueFromInput(_box.Text); OnTextChanged(EventArgs.Empty); } };
            _box.KeyDown += (s, e) => OnKeyDown(e);
            _box.Click += (s, e) => OnClick(e);
            _box.DoubleClick += (s, e) => OnDoubleClick(e);
            Controls.Add(_box);
            Size = new Size(100, _box.PreferredHeight);
        }

        public RepositoryItemTextEdit Properties { get { return (RepositoryItemTextEdit)PropertiesCore; } }

        public override string Text
        {
            get { return _box.Text; }
            set { _box.Text = value; }
        }

        protected override void ShowEditValue()
        {
            _showing = true;
            try { _box.Text = DisplayText(); }
            finally { _showing = false; }
            OnTextChanged(EventArgs.Empty);
        }

        /// <summary>The text that shows EditValue.</summary>
        internal virtual string DisplayText()
        {
            return EditValue == null || EditValue is DBNull ? Properties.NullText : Convert.ToString(EditValue);
        }

        protected internal override void OnPropertiesChanged()
        {
            _box.ReadOnly = Properties.ReadOnly || Properties.TextEditStyle == TextEditStyles.DisableTextEditor;
            _box.Visible = Properties.TextEditStyle != TextEditStyles.HideTextEditor;
            _box.CharacterCasing = Properties.CharacterCasing;
            // MaxLength 0 caps the text at 32767 characters in this stub, unlike DevExpress, where
            // a MaxLength of 0 sets no limit.
            _box.MaxLength = Properties.MaxLength > 0 ? Properties.MaxLength : 32767;
        }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); _box.Focus(); }
    }

    public class MemoEdit : TextEdit
    {
        public MemoEdit() : base(new RepositoryItemMemoEdit())
        {
            _box.Multiline = true;
            _box.ScrollBars = ScrollBars.Both;
            _box.AcceptsReturn = true;
            OnPropertiesChanged();
        }

        public new RepositoryItemMemoEdit Properties { get { return (RepositoryItemMemoEdit)PropertiesCore; } }

        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            _box.WordWrap = Properties.WordWrap;
            _box.ScrollBars = Properties.WordWrap ? ScrollBars.Vertical : ScrollBars.Both;
        }
    }

    /// <summary>A text box with the buttons of Properties.Buttons on its right; a click raises ButtonClick.</summary>
    public class ButtonEdit : TextEdit
    {
        private readonly Panel _buttonPanel;

        public ButtonEdit() : this(new RepositoryItemButtonEdit()) { }

        protected ButtonEdit(RepositoryItemButtonEdit properties) : base(properties)
        {
            _buttonPanel = new Panel { Dock = DockStyle.Right, Width = 0 };
            Controls.Add(_buttonPanel);
        }

        public new RepositoryItemButtonEdit Properties { get { return (RepositoryItemButtonEdit)PropertiesCore; } }

        public event ButtonPressedEventHandler ButtonClick;

        protected virtual void OnButtonClick(ButtonPressedEventArgs e) { if (ButtonClick != null) ButtonClick(this, e); }

        /// <summary>The buttons shown (those of Properties.Buttons).</summary>
        internal virtual EditorButton[] ShownButtons() { return Properties.Buttons.Where(b => b.Visible).ToArray(); }

        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            if (_buttonPanel == null) return;
            _buttonPanel.Controls.Clear();
            EditorButton[] buttons = ShownButtons();
            int width = Math.Max(18, Height - 2);
            for (int i = buttons.Length - 1; i >= 0; i--)
            {
                EditorButton editorButton = buttons[i];
                Button button = new Button { Text = editorButton.DisplayText, Dock = DockStyle.Left, Width = width, Enabled = editorButton.Enabled, TabStop = false };
                button.Click += (s, e) => OnButtonClick(new ButtonPressedEventArgs(editorButton));
                _buttonPanel.Controls.Add(button);
            }
            _buttonPanel.Width = width * buttons.Length;
        }
    }

    public class ComboBoxEdit : BaseEdit
    {
        private readonly ComboBox _combo;
        private bool _showing;

        public ComboBoxEdit() : base(new RepositoryItemComboBox())
        {
            _combo = new ComboBox { Dock = DockStyle.Fill };
            _combo.SelectedIndexChanged += (s, e) =>
            {
                if (_showing) return;
                SetEditValueFromInput(_combo.SelectedItem);
                OnSelectedIndexChanged(EventArgs.Empty);
            };
            _combo.TextChanged += (s, e) => { if (!_showing && _combo.SelectedIndex < 0) SetEditValueFromInput(_combo.Text); OnTextChanged(EventArgs.Empty); };
            Controls.Add(_combo);
            Size = new Size(100, _combo.PreferredHeight);
            OnPropertiesChanged();
        }

        public RepositoryItemComboBox Properties { get { return (RepositoryItemComboBox)PropertiesCore; } }

        public int SelectedIndex { get { return _combo.SelectedIndex; } set { _combo.SelectedIndex = value; } }
        public object SelectedItem { get { return _combo.SelectedItem; } set { _combo.SelectedItem = value; } }
        public override string Text { get { return _combo.Text; } set { _combo.Text = value; } }

        public event EventHandler SelectedIndexChanged;
        protected virtual void OnSelectedIndexChanged(EventArgs e) { if (SelectedIndexChanged != null) SelectedIndexChanged(this, e); }

        protected override void ShowEditValue()
        {
            _showing = true;
            try
            {
                int index = Properties.Items.IndexOf(EditValue);
                _combo.SelectedIndex = index;
                if (index < 0) _combo.Text = EditValue == null ? string.Empty : Convert.ToString(EditValue);
            }
            finally { _showing = false; }
            OnSelectedIndexChanged(EventArgs.Empty);
        }

        protected internal override void OnPropertiesChanged()
        {
            if (_combo == null) return;
            _showing = true;
            try
            {
                object selected = _combo.SelectedItem;
                _combo.Items.Clear();
                _combo.Items.AddRange(Properties.Items.ToArray());
                _combo.SelectedItem = selected;
                _combo.DropDownStyle = Properties.TextEditStyle == TextEditStyles.Standard && !Properties.ReadOnly ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
                // ReadOnly disables the combo box in this stub, so it greys out and cannot take
                // focus. DevExpress keeps a read-only editor enabled and only blocks changes.
                _combo.Enabled = !Properties.ReadOnly;
                _combo.MaxDropDownItems = Math.Max(1, Properties.DropDownRows);
            }
            finally { _showing = false; }
        }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); _combo.Focus(); }
    }

    /// <summary>A radio button per item of Properties.Items; EditValue is the value of the item checked.
    /// One item is checked at a time: the first whose value is EditValue, unless the user picked
    /// another item of that value.</summary>
    public class RadioGroup : BaseEdit
    {
        private readonly FlowLayoutPanel _panel;
        private bool _showing;
        private int _selectedIndex = -1;

        public RadioGroup() : base(new RepositoryItemRadioGroup())
        {
            _panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = true };
            Controls.Add(_panel);
            Properties.Appearance.Changed += (s, e) => { foreach (Control c in _panel.Controls) c.Font = Properties.Appearance.Font; };
        }

        public RepositoryItemRadioGroup Properties { get { return (RepositoryItemRadioGroup)PropertiesCore; } }

        public int SelectedIndex
        {
            get { return _selectedIndex; }
            set
            {
                int index = value >= 0 && value < Properties.Items.Count ? value : -1;
                if (index == _selectedIndex) return;
                _selectedIndex = index;
                object editValue = index >= 0 ? Properties.Items[index].Value : null;
                if (Equals(EditValue, editValue))
                {
                    ShowEditValue();
                    if (SelectedIndexChanged != null) SelectedIndexChanged(this, EventArgs.Empty);
                }
                else EditValue = editValue;
            }
        }

        public event EventHandler SelectedIndexChanged;

        protected override void OnEditValueChanged(EventArgs e)
        {
            base.OnEditValueChanged(e);
            if (SelectedIndexChanged != null) SelectedIndexChanged(this, e);
        }

        protected override void ShowEditValue()
        {
            if (_selectedIndex < 0 || _selectedIndex >= Properties.Items.Count || !Equals(Properties.Items[_selectedIndex].Value, EditValue))
                _selectedIndex = Properties.Items.Cast<RadioGroupItem>().ToList().FindIndex(i => Equals(i.Value, EditValue));
            _showing = true;
            try
            {
                for (int i = 0; i < _panel.Controls.Count; i++)
                    ((RadioButton)_panel.Controls[i]).Checked = i == _selectedIndex;
            }
            finally { _showing = false; }
        }

        protected internal override void OnPropertiesChanged()
        {
            if (_panel == null) return;
            _panel.Controls.Clear();
            foreach (RadioGroupItem item in Properties.Items)
            {
                int index = _panel.Controls.Count;
                RadioButton radio = new RadioButton { Text = item.Description, AutoSize = true };
                if (Properties.Appearance.Options.UseFont) radio.Font = Properties.Appearance.Font;
                radio.CheckedChanged += (s, e) => { if (!_showing && radio.Checked) SelectedIndex = index; };
                _panel.Controls.Add(radio);
            }
            ShowEditValue();
        }
    }

    /// <summary>Shows the item of its data source whose value is EditValue; its drop-down
    /// (made by CreatePopupForm) lists the items with the visible Properties.Columns and sets
    /// EditValue to the value of the item the user picks.</summary>
    public class LookUpEdit : ButtonEdit
    {
        private static readonly EditorButton DefaultButton = new EditorButton(ButtonPredefines.Combo);

        /// <summary>
        /// Text typed into the box becomes EditValue as it stands, through TextEdit's TextChanged
        /// handler. DevExpress instead matches the typed text against the list and sets EditValue
        /// to the ValueMember value of the matching row.
        /// </summary>
        public LookUpEdit() : base(new RepositoryItemLookUpEdit())
        {
            _box.Click += (s, e) => { if (_box.ReadOnly && !Properties.ReadOnly) ShowPopup(); };
            _box.KeyDown += (s, e) => { if (e.KeyCode == Keys.F4 || (e.Alt && e.KeyCode == Keys.Down)) ShowPopup(); };
            OnPropertiesChanged();
        }

        public new RepositoryItemLookUpEdit Properties { get { return (RepositoryItemLookUpEdit)PropertiesCore; } }

        /// <summary>Raised before the drop-down opens; cancelling keeps it closed.</summary>
        public event CancelEventHandler QueryPopUp;
        /// <summary>Raised when the drop-down has opened.</summary>
        public event EventHandler Popup;

        internal override EditorButton[] ShownButtons()
        {
            EditorButton[] buttons = base.ShownButtons();
            return buttons.Length > 0 ? buttons : new[] { DefaultButton };
        }

        internal override string DisplayText() { return Properties.GetDisplayText(EditValue); }

        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            if (_box != null) ShowEditValue();
        }

        protected override void OnButtonClick(ButtonPressedEventArgs e)
        {
            base.OnButtonClick(e);
            if (e.Button.Kind == ButtonPredefines.Combo || e.Button.Kind == ButtonPredefines.DropDown) ShowPopup();
        }

        /// <summary>Makes the drop-down window; its list shows the visible Properties.Columns, filled
        /// from the data source's fields when there are none yet.</summary>
        protected virtual PopupBaseForm CreatePopupForm()
        {
            Properties.PopulateColumns();
            return new LookUpPopupForm(this);
        }

        public void ShowPopup()
        {
            if (Properties.ReadOnly || !Enabled) return;
            CancelEventArgs args = new CancelEventArgs();
            if (QueryPopUp != null) QueryPopUp(this, args);
            if (args.Cancel) return;
            PopupBaseForm form = CreatePopupForm();
            LookUpPopupForm list = form as LookUpPopupForm;
            if (list != null) list.Fill();
            form.Location = PointToScreen(new Point(0, Height));
            form.Width = Math.Max(Width, Properties.PopupWidth);
            form.Show(FindForm());
            if (Popup != null) Popup(this, EventArgs.Empty);
        }

        /// <summary>The drop-down list of a look-up: one row per item, one column per visible look-up column.</summary>
        private class LookUpPopupForm : PopupBaseForm
        {
            private readonly LookUpEdit _edit;
            private readonly DataGridView _list;

            public LookUpPopupForm(LookUpEdit edit)
            {
                _edit = edit;
                _list = new DataGridView
                {
                    Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false,
                    AllowUserToResizeRows = false, RowHeadersVisible = false, MultiSelect = false, AutoGenerateColumns = false,
                    SelectionMode = DataGridViewSelectionMode.FullRowSelect, BackgroundColor = SystemColors.Window,
                };
                _list.CellClick += (s, e) => { if (e.RowIndex >= 0) Pick(e.RowIndex); };
                _list.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter && _list.CurrentRow != null) { e.Handled = true; Pick(_list.CurrentRow.Index); } };
                Controls.Add(_list);
            }

            internal void Fill()
            {
                RepositoryItemLookUpEdit properties = _edit.Properties;
                IList items = properties.List;
                var columns = properties.Columns.Where(c => c.Visible).ToList();
                if (columns.Count == 0) _list.Columns.Add(new DataGridViewTextBoxColumn { HeaderText = string.Empty, AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill });
                foreach (LookUpColumnInfo column in columns)
                    _list.Columns.Add(new DataGridViewTextBoxColumn { HeaderText = column.Caption, Width = Math.Max(10, column.Width), Tag = column.FieldName });
                _list.ColumnHeadersVisible = columns.Count > 1;
                object selected = properties.FindItem(_edit.EditValue);
                if (items != null)
                {
                    foreach (object item in items)
                    {
                        object[] values = columns.Count == 0 ? new object[] { Convert.ToString(item) }
                            : columns.Select(c => (object)Convert.ToString(properties.GetFieldValue(item, c.FieldName))).ToArray();
                        int index = _list.Rows.Add(values);
                        _list.Rows[index].Tag = item;
                        if (item == selected && _list.Columns.Count > 0) _list.CurrentCell = _list.Rows[index].Cells[0];
                    }
                }
                int rows = Math.Max(1, Math.Min(properties.DropDownRows > 0 ? properties.DropDownRows : 7, Math.Max(1, _list.Rows.Count)));
                int rowHeight = _list.RowTemplate.Height;
                Height = rows * rowHeight + (_list.ColumnHeadersVisible ? _list.ColumnHeadersHeight : 0) + 4;
            }

            private void Pick(int rowIndex)
            {
                object item = _list.Rows[rowIndex].Tag;
                _edit.EditValue = _edit.Properties.GetFieldValue(item, _edit.Properties.ValueMember);
                Close();
                _edit.Focus();
            }
        }
    }
}
