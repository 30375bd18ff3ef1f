using System.IO;
using System.Collections;

namespace Resizer
{
	/// <summary>
	/// サイズ直接指定 (Pixel)
	/// </summary>
	public class ResizeDirect : ResizeSetting
	{
		/// <summary>
		/// 画面の値 (Setting.height, Setting.width) から作成
		/// </summary>
		public ResizeDirect() : base(Setting.height, Setting.width)
		{
		}

		/// <summary>
		/// 設定ファイルの値から作成
		/// </summary>
		public ResizeDirect(Hashtable hash) : base(hash)
		{
		}

		protected override double getRate(string value, int size)
		{
			return double.Parse(value) / size;
		}

		public override void writeIniFile(StreamWriter sw)
		{
			sw.WriteLine("setting.resize.type=direct");
		}
	} // public class ResizeDirect : ResizeSetting
} // namespace Resizer
