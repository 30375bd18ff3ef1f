using System.Drawing;
using System.Drawing.Imaging;

namespace Resizer
{
	/// <summary>
	/// PNG形式で保存
	/// </summary>
	public class PngDrawer : ImageDrawer
	{
		protected override void save(Bitmap image, string path)
		{
			image.Save(path, ImageFormat.Png);
		}
	} // public class PngDrawer : ImageDrawer
} // namespace Resizer
