/*
 * Writes the resized image as JPEG through the GDI+ JPEG encoder, passing
 * Setting.jpgSetting.quality as the Quality encoder parameter.
 */
using System.Drawing;
using System.Drawing.Imaging;

namespace Resizer
{
	/// <summary>
	/// Jpeg形式で保存 (画質は Setting.jpgSetting.quality)
	/// </summary>
	public class JpegDrawer : ImageDrawer
	{
		protected override void save(Bitmap image, string path)
		{
			ImageCodecInfo jpegCodec = null;
			foreach (ImageCodecInfo info in ImageCodecInfo.GetImageEncoders())
			{
				// The loop does not break, so the last encoder whose format ID is JPEG is the one
				// kept.
				if (info.FormatID == ImageFormat.Jpeg.Guid) jpegCodec = info;
			}
			EncoderParameters parameters = new EncoderParameters(1);
			parameters.Param[0] = new EncoderParameter(Encoder.Quality, Setting.jpgSetting.quality);
			image.Save(path, jpegCodec, parameters);
		}
	} // public class JpegDrawer : ImageDrawer
} // namespace Resizer
