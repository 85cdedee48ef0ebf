/*
 * Models one automatic import run as a persistent log row. It maps the stored StatusID to a status
 * enum and an icon, formats a description and the elapsed time, lazily loads the run's per-shop
 * rows, and trims text to column limits before saving. A caller working on its own connection must
 * call AssignParallelConnection before the first LogShops access, because the loaded collection is
 * cached.
 */
#region Imports

using System;
using System.Drawing;
using Obtaza.Data.Core;
using Obtaza.PrideLia.PersistentObjects;
using Obtaza.PrideLia.Retail.DTS;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.Resources;

#endregion

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
	public class RCAutoImportLog : PersistentRCAutoImportLog
	{
		#region Custom Fields

		public const string FIELD_Icon = "Icon";
		public const string FIELD_Status = "Status";
		public const string FIELD_ImportTime = "ImportTime";

		#endregion

		#region Construction

		OleDbServerConnection _connection;
		RCAutoImportLogShops _logShops;

		#endregion

		#region Properties

		/// <summary>
		/// Unknown status values fall back to the error icon, the same as Failure.
		/// </summary>
		public Image Icon
		{
			get
			{
				switch (Status)
				{
					case AutoImportLogStatusEnum.Failure:
						return Icons.Symbol_Error.ToBitmap();
					case AutoImportLogStatusEnum.Running:
						return Icons.Symbol_Refresh.ToBitmap();
					case AutoImportLogStatusEnum.Success:
						return Icons.Symbol_Check.ToBitmap();
					default:
						return Icons.Symbol_Error.ToBitmap();
				}
			}
		}

		/// <summary>
		/// Stored as a short StatusID; the getter casts back, so a StatusID with no enum member
		/// yields an unnamed enum value.
		/// </summary>
		public AutoImportLogStatusEnum Status
		{
			get { return (AutoImportLogStatusEnum)StatusID; }
			set { StatusID = Convert.ToInt16(value); }
		}

		public RCAutoImportLogShops LogShops
		{
			get
			{
				// Loaded once and cached, so assigning a different connection afterwards does not
				// reload it.
				if (_logShops == null)
				{
					if (_connection == null)
					{
						_logShops = new RCAutoImportLogShops();
					}
					else
					{
						_logShops = new RCAutoImportLogShops(_connection);
					}
					_logShops.LoadByLogID(AutoImportID);
				}
				return _logShops;
			}
		}

		public string Description
		{
			get { return string.Format("[RunID: {0}] Run Date: {1} - Run By: {2} - Response: {3}", AutoImportID, RunDate.ToString(), RunBy, Status.ToString()); }
		}

		public string ImportTime
		{
			get
			{
				try
				{
					TimeSpan timeSpan = ConnectionEnded - ConnectionStarted;
					return string.Format("{0}:{1}:{2}", timeSpan.Hours.ToString("00"), timeSpan.Minutes.ToString("00"), timeSpan.Seconds.ToString("00"));
				}
				catch (Exception)
				{
					return "UNKNOWN";
				}
			}
		}

		#endregion

		#region Override

		public override void Update()
		{
			// RunBy defaults to the OS user when empty and is then cut to the column's MaxLength,
			// as is ResponseMessage, so the save stays within column sizes.
			if (string.IsNullOrEmpty(RunBy)) RunBy = Environment.UserName;
            if (RunBy.Length > _runBy.MaxLength) RunBy = RunBy.Substring(0, _runBy.MaxLength);
			if (ResponseMessage.Length > _responseMessage.MaxLength) ResponseMessage = ResponseMessage.Substring(0, _responseMessage.MaxLength);

			base.Update();
		}

		#endregion

		#region Hidden

		internal void AssignParallelConnection(OleDbServerConnection connection)
		{
			_connection = connection;
		}

		#endregion
	}
}
