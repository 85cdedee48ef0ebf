/*
 * Represents one per-day message under a shop's import log row, choosing its icon from LogTypeID
 * and trimming ResponseMessage to its column size before saving.
 */
#region Imports

using System.Drawing;
using Obtaza.PrideLia.Retail.DTS;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.Resources;

#endregion

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
	public class RCAutoImportLogShopDay : PersistentRCAutoImportLogShopDay
	{
		#region Fields

		public const string FIELD_Icon = "Icon";

		#endregion

		#region Properties

		public Image Icon
		{
			get
			{
				// Error and Warning get their own icons; Success and any other type show the
				// information icon.
				if (LogTypeID == (int)AutoImportLogShopDayType.Error)
				{
					return Icons.Symbol_Error.ToBitmap();
				}
				else if (LogTypeID == (int)AutoImportLogShopDayType.Warning)
				{
					return Icons.Symbol_Exclamation.ToBitmap();
				}
				return Icons.Symbol_Information.ToBitmap();
			}
		}

		#endregion

		#region Override

		public override void Update()
		{
			if (ResponseMessage.Length > _responseMessage.MaxLength) ResponseMessage = ResponseMessage.Substring(0, _responseMessage.MaxLength);

			base.Update();
		}

		#endregion
	}
}
