using System;
using System.Collections.Generic;

namespace Obtaza.Data.Core
{
	/// <summary>
	/// A column the user can filter or sort on in the query builder, and, once chosen, the
	/// operator, values, AND/OR link and sort direction picked for it.
	/// </summary>
	public class QueryField
	{
		#region Fields
		private string _fieldName;
		private string _displayName;
		private Type _dataType;
		private QueryFieldValue _firstValue = new QueryFieldValue();
		private QueryFieldValue _secondValue = new QueryFieldValue();
		#endregion

		public QueryField(string fieldName, string displayName, Type dataType)
		{
			_fieldName = fieldName;
			_displayName = displayName;
			_dataType = dataType;
		}

		#region Properties
		public string FieldName { get { return _fieldName; } }
		public string DisplayName { get { return _displayName; } }
		public Type DataType { get { return _dataType; } }
		public string SelectedOperator { get; set; }
		public string FilterCondition { get; set; }
		public string SortType { get; set; }
		public QueryFieldValue FirstValue { get { return _firstValue; } }
		public QueryFieldValue SecondValue { get { return _secondValue; } }
		/// <summary>The query that lists the values to pick from (columns ItemText, ItemKey).</summary>
		public string ValueItemSql { get; set; }
		public bool HasValueItems { get { return !string.IsNullOrEmpty(ValueItemSql); } }
		#endregion

		/// <summary>
		/// The same column with nothing chosen yet.
		/// </summary>
		public object Copy()
		{
			QueryField copy = new QueryField(_fieldName, _displayName, _dataType);
			copy.ValueItemSql = ValueItemSql;
			return copy;
		}
	}

	/// <summary>
	/// One value of a condition: the text the user saw and the value put into the SQL.
	/// </summary>
	public class QueryFieldValue
	{
		private string _valueAsText = string.Empty;

		public string ValueAsText { set { _valueAsText = value ?? string.Empty; } }
		public object FormattedValue { get; set; }

		/// <summary>The text the user saw; "" while no value is set.</summary>
		public override string ToString()
		{
			return _valueAsText;
		}
	}

	public class QueryFieldsCollection : List<QueryField>
	{
	}

	/// <summary>
	/// One entry of a pick list: the text shown and the key used in the query.
	/// </summary>
	public class DataValueItem
	{
		private string _itemText;
		private object _itemKey;

		public DataValueItem(string itemText, object itemKey) : this(itemText, itemKey, false) { }

		/// <summary>isDefault is only a marker for the reader: the caller adds and selects the default entry itself.</summary>
		public DataValueItem(string itemText, object itemKey, bool isDefault)
		{
			_itemText = itemText;
			_itemKey = itemKey;
		}

		public string ItemText { get { return _itemText; } }
		public object ItemKey { get { return _itemKey; } }
	}

	public class DataValueItemsCollection : List<DataValueItem>
	{
	}

	/// <summary>
	/// Raised by the query builder when a field's pick list is wanted.
	/// </summary>
	public class QueryFieldSelectedEventArgs : EventArgs
	{
	}
}
