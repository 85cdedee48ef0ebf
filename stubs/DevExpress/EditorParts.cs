// Stand-in for the commercial DevExpress control library, built on Windows Forms:
// the settings ("Properties") of the editors and the parts they are made of (buttons,
// look-up columns, combo and radio items).
using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraEditors.Controls
{
    public enum ButtonPredefines { Ellipsis, Combo, DropDown, OK, Close, Right, Left, Up, Down, Plus, Minus, Delete, Search, Clear, Glyph }
    public enum TextEditStyles { Standard, DisableTextEditor, HideTextEditor }
    public enum SearchMode { OnlyInPopup, AutoComplete, AutoFilter }

    public delegate void ButtonPressedEventHandler(object sender, ButtonPressedEventArgs e);

    public class ButtonPressedEventArgs : EventArgs
    {
        public ButtonPressedEventArgs(EditorButton button) { Button = button; }
        public EditorButton Button { get; private set; }
    }

    public class EditorButton
    {
        public EditorButton() : this(ButtonPredefines.Ellipsis) { }
        public EditorButton(ButtonPredefines kind) { Kind = kind; Visible = true; Enabled = true; }

        public ButtonPredefines Kind { get; set; }
        public string Caption { get; set; }
        public bool Visible { get; set; }
        public bool Enabled { get; set; }

        /// <summary>What the button shows: its caption, else a sign for its kind.</summary>
        internal string DisplayText
        {
            get
            {
                if (!string.IsNullOrEmpty(Caption)) return Caption;
                switch (Kind)
                {
                    case ButtonPredefines.Combo: case ButtonPredefines.DropDown: case ButtonPredefines.Down: return "\u25BC";
                    case ButtonPredefines.Ellipsis: return "...";
                    case ButtonPredefines.Plus: return "+";
                    case ButtonPredefines.Minus: return "-";
                    default: return Kind.ToString();
                }
            }
        }
    }

    public class EditorButtonCollection : Collection<EditorButton>
    {
        internal event EventHandler Changed;
        public void AddRange(EditorButton[] buttons) { foreach (EditorButton b in buttons) Add(b); }
        protected override void InsertItem(int index, EditorButton item) { base.InsertItem(index, item); OnChanged(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); OnChanged(); }
        protected override void ClearItems() { base.ClearItems(); OnChanged(); }
        protected override void SetItem(int index, EditorButton item) { base.SetItem(index, item); OnChanged(); }
        private void OnChanged() { if (Changed != null) Changed(this, EventArgs.Empty); }
    }

    /// <summary>A column of a look-up's drop-down list, for one field of the data source.</summary>
    public class LookUpColumnInfo
    {
        public LookUpColumnInfo() { Visible = true; Width = 80; }
        public LookUpColumnInfo(string fieldName) : this() { FieldName = fieldName; Caption = fieldName; }
        public LookUpColumnInfo(string fieldName, string caption, int width) : this(fieldName) { Caption = caption; Width = width; }

        public string FieldName { get; set; }
        public string Caption { get; set; }
        public int Width { get; set; }
        public bool Visible { get; set; }
    }

    public class LookUpColumnInfoCollection : Collection<LookUpColumnInfo>
    {
        private readonly Repository.RepositoryItemLookUpEdit _owner;
        internal LookUpColumnInfoCollection(Repository.RepositoryItemLookUpEdit owner) { _owner = owner; }

        /// <summary>The column of that field; the list is first filled from the data source's fields when empty.</summary>
        public LookUpColumnInfo this[string fieldName]
        {
            get { _owner.PopulateColumns(); return this.FirstOrDefault(c => c.FieldName == fieldName); }
        }

        public void AddRange(LookUpColumnInfo[] columns) { foreach (LookUpColumnInfo c in columns) Add(c); }
    }

    public class RadioGroupItem
    {
        public RadioGroupItem() { }
        public RadioGroupItem(object value, string description) { Value = value; Description = description; }
        public object Value { get; set; }
        public string Description { get; set; }
    }

    public class RadioGroupItemCollection : Collection<RadioGroupItem>
    {
        internal event EventHandler Changed;
        public void AddRange(RadioGroupItem[] items) { foreach (RadioGroupItem i in items) Add(i); }
        protected override void InsertItem(int index, RadioGroupItem item) { base.InsertItem(index, item); OnChanged(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); OnChanged(); }
        protected override void ClearItems() { base.ClearItems(); OnChanged(); }
        protected override void SetItem(int index, RadioGroupItem item) { base.SetItem(index, item); OnChanged(); }
        private void OnChanged() { if (Changed != null) Changed(this, EventArgs.Empty); }
    }

    public class ComboBoxItemCollection : Collection<object>
    {
        internal event EventHandler Changed;
        public void AddRange(object[] items) { foreach (object i in items) Add(i); }
        protected override void InsertItem(int index, object item) { base.InsertItem(index, item); OnChanged(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); OnChanged(); }
        protected override void ClearItems() { base.ClearItems(); OnChanged(); }
        protected override void SetItem(int index, object item) { base.SetItem(index, item); OnChanged(); }
        private void OnChanged() { if (Changed != null) Changed(this, EventArgs.Empty); }
    }
}

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>Settings of an editor; a change is shown by the editor at once.</summary>
    public class RepositoryItem : ISupportInitialize
    {
        private bool _readOnly;
        internal BaseEdit Owner;

        internal RepositoryItem() { }

        public AppearanceObject Appearance { get; internal set; }
        public bool ReadOnly { get { return _readOnly; } set { _readOnly = value; Changed(); } }

        internal void Changed() { if (Owner != null) Owner.OnPropertiesChanged(); }

        /// <summary>
        /// BeginInit holds nothing back in this stub, so every setter in between still refreshes
        /// the owner, and EndInit refreshes it once more. DevExpress repository items defer change
        /// notifications until EndInit.
        /// </summary>
        public void BeginInit() { }
        public void EndInit() { Changed(); }
    }

    public class RepositoryItemTextEdit : RepositoryItem
    {
        private CharacterCasing _characterCasing;
        private int _maxLength;
        private string _nullText = string.Empty;
        private TextEditStyles _textEditStyle;

        public CharacterCasing CharacterCasing { get { return _characterCasing; } set { _characterCasing = value; Changed(); } }
        public int MaxLength { get { return _maxLength; } set { _maxLength = value; Changed(); } }
        public string NullText { get { return _nullText; } set { _nullText = value ?? string.Empty; Changed(); } }
        public TextEditStyles TextEditStyle { get { return _textEditStyle; } set { _textEditStyle = value; Changed(); } }
    }

    public class RepositoryItemMemoEdit : RepositoryItemTextEdit
    {
        private bool _wordWrap = true;
        public bool WordWrap { get { return _wordWrap; } set { _wordWrap = value; Changed(); } }
    }

    public class RepositoryItemButtonEdit : RepositoryItemTextEdit
    {
        public RepositoryItemButtonEdit()
        {
            Buttons = new EditorButtonCollection();
            Buttons.Changed += (s, e) => Changed();
        }

        public EditorButtonCollection Buttons { get; private set; }
    }

    public class RepositoryItemComboBox : RepositoryItemButtonEdit
    {
        private int _dropDownRows = 7;

        public RepositoryItemComboBox()
        {
            Items = new ComboBoxItemCollection();
            Items.Changed += (s, e) => Changed();
        }

        public ComboBoxItemCollection Items { get; private set; }
        public int DropDownRows { get { return _dropDownRows; } set { _dropDownRows = value; Changed(); } }
    }

    public class RepositoryItemRadioGroup : RepositoryItem
    {
        public RepositoryItemRadioGroup()
        {
            Items = new RadioGroupItemCollection();
            Items.Changed += (s, e) => Changed();
        }

        public RadioGroupItemCollection Items { get; private set; }
    }

    public class RepositoryItemLookUpEdit : RepositoryItemButtonEdit
    {
        private object _dataSource;
        private string _displayMember = string.Empty, _valueMember = string.Empty;

        public RepositoryItemLookUpEdit()
        {
            Columns = new LookUpColumnInfoCollection(this);
            DropDownRows = 7;
            SearchMode = SearchMode.AutoComplete;
        }

        /// <summary>A DataTable, DataView or list whose items the drop-down lists.</summary>
        public object DataSource { get { return _dataSource; } set { _dataSource = value; Columns.Clear(); Changed(); } }
        public string DisplayMember { get { return _displayMember; } set { _displayMember = value ?? string.Empty; Changed(); } }
        public string ValueMember { get { return _valueMember; } set { _valueMember = value ?? string.Empty; Changed(); } }
        public LookUpColumnInfoCollection Columns { get; private set; }
        public int DropDownRows { get; set; }
        public int PopupWidth { get; set; }
        public SearchMode SearchMode { get; set; }
        public int AutoSearchColumnIndex { get; set; }

        /// <summary>Number of editors using these settings.</summary>
        public int LinkCount { get { return Owner != null ? 1 : 0; } }

        /// <summary>The items of the data source.</summary>
        internal IList List
        {
            get { return _dataSource == null ? null : ListBindingHelper.GetList(_dataSource) as IList; }
        }

        internal PropertyDescriptorCollection ItemProperties
        {
            get
            {
                IList list = List;
                if (list == null) return new PropertyDescriptorCollection(null);
                ITypedList typed = list as ITypedList;
                if (typed != null) return typed.GetItemProperties(null);
                Type itemType = ListBindingHelper.GetListItemType(list);
                if (itemType == typeof(object) && list.Count > 0 && list[0] != null) return TypeDescriptor.GetProperties(list[0]);
                return TypeDescriptor.GetProperties(itemType);
            }
        }

        /// <summary>Makes a column per field of the data source when there is none yet.</summary>
        public void PopulateColumns()
        {
            if (Columns.Count > 0) return;
            foreach (PropertyDescriptor pd in ItemProperties)
                if (pd.IsBrowsable && !typeof(IList).IsAssignableFrom(pd.PropertyType)) Columns.Add(new LookUpColumnInfo(pd.Name));
        }

        internal object GetFieldValue(object item, string field)
        {
            if (item == null) return null;
            if (string.IsNullOrEmpty(field)) return item;
            PropertyDescriptor pd = ItemProperties.Find(field, true) ?? TypeDescriptor.GetProperties(item).Find(field, true);
            object value = pd == null ? null : pd.GetValue(item);
            return value is DBNull ? null : value;
        }

        /// <summary>The item whose value (ValueMember field, or the item itself) is the given one.</summary>
        internal object FindItem(object value)
        {
            IList list = List;
            if (list == null || value == null) return null;
            foreach (object item in list)
            {
                object itemValue = GetFieldValue(item, _valueMember);
                if (Equals(itemValue, value) || (itemValue is IConvertible && value is IConvertible && Convert.ToString(itemValue) == Convert.ToString(value)))
                    return item;
            }
            return null;
        }

        internal string GetDisplayText(object editValue)
        {
            // NullText starts empty in this stub, so a null value shows blank text, whereas the
            // DevExpress look-up editor has a non-empty default NullText.
            if (editValue == null || editValue is DBNull) return NullText;
            object item = FindItem(editValue);
            if (item == null) return string.IsNullOrEmpty(_valueMember) ? Convert.ToString(editValue) : NullText;
            return Convert.ToString(GetFieldValue(item, _displayMember));
        }
    }
}

namespace DevExpress.XtraEditors.Popup
{
    /// <summary>The window a drop-down editor opens under itself.</summary>
    public class PopupBaseForm : Form
    {
        public PopupBaseForm()
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            KeyPreview = true;
        }

        protected override void OnDeactivate(EventArgs e)
        {
            base.OnDeactivate(e);
            Close();
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Escape) Close();
        }
    }
}
