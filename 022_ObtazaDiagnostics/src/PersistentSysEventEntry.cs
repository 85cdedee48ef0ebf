/*
 * Holds one row of the SysEventEntry table on SQL Server as nine DataFields, registered in _fields
 * in a fixed order that both Populate and Update walk. A new entry is stamped with the current
 * time and the Error type, and each property setter goes through SetValue. Update sends the row
 * only while it is still unsaved; afterwards it marks it Unchanged, so a second call sends
 * nothing.
 */
using System;
using System.Data;
using System.Data.SqlClient;

using Obtaza.Data.Core;

namespace Obtaza.Diagnostics
{
	/// <summary>
	/// A row of the SysEventEntry table (its key, SysEventEntryID, is an identity column).
	/// Entries are written once: Update inserts a new entry through the stored procedure
	/// sysevententry_Insert.
	/// </summary>
	public class PersistentSysEventEntry : BaseDataObject
	{
		#region Field constants
		public const string FIELD_EVENTDATE = "EventDate";
		public const string FIELD_EVENTTYPE = "EventType";
		public const string FIELD_SOURCE = "Source";
		public const string FIELD_PROCESSNAME = "ProcessName";
		public const string FIELD_COMPUTERNAME = "ComputerName";
		public const string FIELD_USERNAME = "UserName";
		public const string FIELD_DESCRIPTION = "Description";
		public const string FIELD_TECHNICALINFO = "TechnicalInfo";
		public const string FIELD_SCREENSTATE = "ScreenState";
		#endregion

		#region Fields
		/// <summary>
		/// The DataField names double as reader column names in Populate and as stored procedure
		/// parameter names in Update, so they must match both.
		/// </summary>
		protected DataField _eventDate = new DataField(FIELD_EVENTDATE, typeof(DateTime), false);
		protected DataField _eventType = new DataField(FIELD_EVENTTYPE, typeof(int), false);
		protected DataField _source = new DataField(FIELD_SOURCE, typeof(string), false);
		protected DataField _processName = new DataField(FIELD_PROCESSNAME, typeof(string), false);
		protected DataField _computerName = new DataField(FIELD_COMPUTERNAME, typeof(string), false);
		protected DataField _userName = new DataField(FIELD_USERNAME, typeof(string), false);
		protected DataField _description = new DataField(FIELD_DESCRIPTION, typeof(string), false);
		protected DataField _technicalInfo = new DataField(FIELD_TECHNICALINFO, typeof(string), false);
		protected DataField _screenState = new DataField(FIELD_SCREENSTATE, typeof(byte[]), false);
		#endregion

		public PersistentSysEventEntry()
		{
			// These are defaults: a row read by Populate overwrites them unless its column is
			// DBNull.
			_eventDate.CurrentValue = DateTime.Now;
			_eventType.CurrentValue = (int)EventEntryType.Error;
			// This order is the order of the insert parameters and of the loop in Populate.
			_fields.AddRange(new DataField[] { _eventDate, _eventType, _source, _processName, _computerName, _userName, _description, _technicalInfo, _screenState });
		}

		#region Properties
		public DateTime EventDate { get { return Convert.ToDateTime(_eventDate.CurrentValue); } set { SetValue(_eventDate, value); } }
		/// <summary>
		/// The enum is kept as a plain int in its field; the getter converts it back, so an unknown
		/// stored code comes back as an enum value with no name.
		/// </summary>
		public EventEntryType EventType { get { return (EventEntryType)Convert.ToInt32(_eventType.CurrentValue); } set { SetValue(_eventType, (int)value); } }
		public string Source { get { return Convert.ToString(_source.CurrentValue); } set { SetValue(_source, value); } }
		public string ProcessName { get { return Convert.ToString(_processName.CurrentValue); } set { SetValue(_processName, value); } }
		public string ComputerName { get { return Convert.ToString(_computerName.CurrentValue); } set { SetValue(_computerName, value); } }
		public string UserName { get { return Convert.ToString(_userName.CurrentValue); } set { SetValue(_userName, value); } }
		public string Description { get { return Convert.ToString(_description.CurrentValue); } set { SetValue(_description, value); } }
		public string TechnicalInfo { get { return Convert.ToString(_technicalInfo.CurrentValue); } set { SetValue(_technicalInfo, value); } }
		public byte[] ScreenState { get { return _screenState.CurrentValue as byte[]; } set { SetValue(_screenState, value); } }
		#endregion

		#region Methods
		protected override void Populate(SqlDataReader reader)
		{
			foreach (DataField field in _fields)
			{
				// A DBNull column is skipped, so the field keeps whatever value it had before: the
				// constructor default or null.
				if (reader[field.FieldName] == DBNull.Value) continue;
				field.CurrentValue = reader[field.FieldName];
				field.OriginalValue = field.CurrentValue;
			}
			_dataRowState = DataRowState.Unchanged;
		}

		/// <summary>
		/// Inserts a new entry in the active transaction; an entry already written is not sent again.
		/// </summary>
		public override void Update()
		{
			// Rows already written or read back are never updated.
			if (_dataRowState != DataRowState.Added) return;

			using (SqlCommand cmd = new SqlCommand("sysevententry_Insert", _serverConnection.ActiveConnection, _serverConnection.ActiveTransaction))
			{
				cmd.CommandType = CommandType.StoredProcedure;
				foreach (DataField field in _fields)
				{
					// A parameter whose Value is null is not sent at all, so a missing value is
					// passed as DBNull instead.
					cmd.Parameters.AddWithValue(field.FieldName, field.CurrentValue ?? DBNull.Value);
				}
				// A null picture has no type to infer from, so the column type is given.
				cmd.Parameters[FIELD_SCREENSTATE].SqlDbType = SqlDbType.Image;
				cmd.ExecuteNonQuery();
			}

			_dataRowState = DataRowState.Unchanged;
		}

		private void SetValue(DataField field, object value)
		{
			// object.Equals compares byte arrays by reference, so a new array with the same bytes
			// still counts as a change.
			if (!Equals(field.CurrentValue, value))
				DataStateChanged(DataRowState.Modified, field.FieldName);
			field.CurrentValue = value;
			// The field is flagged dirty even when the value did not change.
			field.IsDirty = true;
		}
		#endregion
	}
}
