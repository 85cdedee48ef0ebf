using Obtaza.Data.Core;

namespace Obtaza.Diagnostics
{
	/// <summary>
	/// Hands out new entries for the SysEventEntry table.
	/// </summary>
	public static class EventManager
	{
		/// <summary>
		/// The database the entries are written to; the program sets it when it opens its
		/// SQL Server connection.
		/// </summary>
		public static ServerConnection DataServer { get; set; }

		/// <summary>
		/// A new, unsaved entry on DataServer; its Update inserts it.
		/// </summary>
		public static SysEventEntry NewEvent()
		{
			SysEventEntry entry = new SysEventEntry();
			entry.DBServer = DataServer;
			return entry;
		}
	}

	/// <summary>The kind of event an entry records.</summary>
	public enum EventEntryType
	{
		Error = 1
	}

	/// <summary>
	/// One recorded event (an error a form met), with the screen as it was.
	/// </summary>
	public class SysEventEntry : PersistentSysEventEntry
	{
	}
}
