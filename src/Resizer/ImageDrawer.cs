using System.Drawing;

namespace Resizer
{
	/// <summary>
	/// 画像の書き出し
	/// </summary>
	public abstract class ImageDrawer
	{
		/// <summary>
		/// Setting.resize でリサイズして path に保存する。
		/// </summary>
		public void saveImage(Bitmap src, string path)
		{
			using (Bitmap dest = Setting.resize.resize(src))
			{
				save(dest, path);
			}
		}

		/// <summary>
		/// 形式ごとの保存
		/// </summary>
		protected abstract void save(Bitmap image, string path);
	} // public abstract class ImageDrawer
} // namespace Resizer
