namespace Resizer
{
	/// <summary>
	/// Jpeg設定
	/// </summary>
	public class JpegSetting
	{
		/// <summary>
		/// 画質 (0～100)
		/// </summary>
		public int quality;
	} // public class JpegSetting
} // namespace Resizer
