using System;

namespace Obtaza.Data.Core
{
	/// <summary>
	/// One column of a persistent object: its name and type, the value held now and the value
	/// last read, and the rules ValidateField checks (Nullable, MaxLength).
	/// </summary>
	public class DataField
	{
		#region Fields
		private string _fieldName;
		private Type _dataType;
		private int _maxLength = -1;
		#endregion

		/// <summary>
		/// isIdentity marks the key the database numbers itself; SetDefaults may set it again.
		/// </summary>
		public DataField(string fieldName, Type dataType, bool isIdentity)
		{
			_fieldName = fieldName;
			_dataType = dataType;
			IsIdentity = isIdentity;
		}

		#region Properties
		public string FieldName { get { return _fieldName; } }
		public Type DataType { get { return _dataType; } }
		/// <summary>The raw reader value, or what a setter last assigned.</summary>
		public object CurrentValue { get; set; }
		public object OriginalValue { get; set; }
		public bool IsDirty { get; set; }
		public bool Nullable { get; set; } = true;
		public bool IsIdentity { get; set; }
		/// <summary>The longest text the column takes; -1 (the default) means no limit.</summary>
		public int MaxLength { get { return _maxLength; } set { _maxLength = value; } }
		#endregion
	}
}
