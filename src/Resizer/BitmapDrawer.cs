using System.Drawing;
using System.Drawing.Imaging;

namespace Resizer
{
	/// <summary>
	/// BMP形式で保存
	/// </summary>
	public class BitmapDrawer : ImageDrawer
	{
		protected override void save(Bitmap image, string path)
		{
			image.Save(path, ImageFormat.Bmp);
		}
	} // public class BitmapDrawer : ImageDrawer
} // namespace Resizer
