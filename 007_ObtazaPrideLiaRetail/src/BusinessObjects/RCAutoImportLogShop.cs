/*
 * Models the log row for one shop within an import run. It exposes display values such as file
 * names, icon, shop code and name, elapsed time and description, lazily loads the shop and the
 * shop's per-day log rows, and fills and trims text fields before saving. AssignParallelConnection
 * selects the connection used by those lazy loads, and it must be set before their first access to
 * take effect. GetCashSheetFile turns the cash placeholder written by the copy service into an
 * empty string.
 */
#region Imports

using System;
using System.Drawing;
using System.IO;
using Obtaza.Common;
using Obtaza.Data.Core;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Retail.DTS;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.Resources;

#endregion

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
	public class RCAutoImportLogShop : PersistentRCAutoImportLogShop
	{
		#region Custom Fields

		public const string FIELD_Icon = "Icon";
		public const string FIELD_ShopCode = "ShopCode";
		public const string FIELD_ShopName = "ShopName";

		public const string FIELD_Status = "Status";
		public const string FIELD_ImportTime = "ImportTime";

		public const string FIELD_SalesFileName = "SalesFileName";
		public const string FIELD_CashFileName = "CashFileName";

		#endregion

		#region Construction

		OleDbServerConnection _connection;
		SysShop _shop;
		RCAutoImportLogShopDays _logShopDays;

		#endregion

		#region Properties

		public string SalesFileName
		{
			get
			{
				// Placeholder values with no directory, such as "NA", come back unchanged from
				// GetFileName; if it throws on the stored text, the raw text is returned instead.
				try
				{
					return Path.GetFileName(SalesFilePath);
				}
				catch (Exception)
				{
					return SalesFilePath;
				}
			}
		}

		public string CashFileName
		{
			get
			{
				try
				{
					return Path.GetFileName(CashFilePath);
				}
				catch (Exception)
				{
					return CashFilePath;
				}
			}
		}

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

		public AutoImportLogStatusEnum Status
		{
			get { return (AutoImportLogStatusEnum) StatusID; }
			set { StatusID = Convert.ToInt16(value); }
		}

		public SysShop Shop
		{
			get
			{
				// Only a successful load is cached; if the shop is not found, _shop stays null and
				// the next access queries again.
				if (_shop == null)
				{
					SysShops shops = null;
					if (_connection == null)
					{
						shops = new SysShops();
					}
					else
					{
						shops = new SysShops(_connection);
					}
					if (shops.Load(ShopID))
					{
						_shop = shops.First;
					}
				}
				return _shop;
			}
		}

		public string ShopCode
		{
			get
			{
				// Empty rather than null when no shop row was found, so grids and Description
				// always get a string.
				if (Shop == null) return string.Empty;
				return Shop.ShopCode;
			}
		}

		public string ShopName
		{
			get
			{
				if (Shop == null) return string.Empty;
				return Shop.ShopName;
			}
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

		public string Description
		{
			get { return string.Format("[{0}] {1} - {2}", ShopCode, ShopName, ResponseMessage); }
		}

		/// <summary>
		/// Loaded once by this row's AutoImportLogShopID and cached, so rows added through the
		/// returned collection stay visible to later reads.
		/// </summary>
		public RCAutoImportLogShopDays LogShopDays
		{
			get
			{
				if (_logShopDays == null)
				{
					if (_connection == null)
					{
						_logShopDays = new RCAutoImportLogShopDays();
					}
					else
					{
						_logShopDays = new RCAutoImportLogShopDays(_connection);
					}
					_logShopDays.LoadByLogShopID(AutoImportLogShopID);
				}
				return _logShopDays;
			}
		}

		#endregion

		#region Override

		public override void Update()
		{
		    // Empty paths become "NA" before the length checks, which read .Length on both paths
		    // and would throw on null.
		    if (string.IsNullOrEmpty(CashFilePath))
		    {
                CashFilePath = "NA";
            }

            if (string.IsNullOrEmpty(SalesFilePath))
            {
                SalesFilePath = "NA";
            }

            // Each text field is cut to its column's MaxLength; for example, a 300-character path
            // with MaxLength 255 keeps its first 255 characters.
            if (CashFilePath.Length > _cashFilePath.MaxLength) CashFilePath = CashFilePath.Substring(0, _cashFilePath.MaxLength);
			if (SalesFilePath.Length > _salesFilePath.MaxLength) SalesFilePath = SalesFilePath.Substring(0, _salesFilePath.MaxLength);
			if (ResponseMessage.Length > _responseMessage.MaxLength) ResponseMessage = ResponseMessage.Substring(0, _responseMessage.MaxLength);
			if (HelpMessage.Length > _helpMessage.MaxLength) HelpMessage = HelpMessage.Substring(0, _helpMessage.MaxLength);

			base.Update();
		}

		#endregion

		#region Subclass functions

		public string GetCashSheetFile()
		{
			// The comparison is case-insensitive through ToLower, so the "<Not Implemented>" value
			// written when no cash file is copied yields an empty string.
			if (CashFilePath.ToLower() == "<not implemented>") return string.Empty;
			return CashFilePath;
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
