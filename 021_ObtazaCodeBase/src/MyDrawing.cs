using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;

namespace Obtaza.CodeBase
{
	public static class MyDrawing
	{
		/// <summary>
		/// A PNG picture of the primary screen as it is now.
		/// </summary>
		public static byte[] GetCurrentScreenAsByte()
		{
			Rectangle bounds = Screen.PrimaryScreen.Bounds;
			using (Bitmap bitmap = new Bitmap(bounds.Width, bounds.Height))
			using (MemoryStream stream = new MemoryStream())
			{
				using (Graphics graphics = Graphics.FromImage(bitmap))
				{
					graphics.CopyFromScreen(bounds.Location, Point.Empty, bounds.Size);
				}
				bitmap.Save(stream, ImageFormat.Png);
				return stream.ToArray();
			}
		}
	}
}
