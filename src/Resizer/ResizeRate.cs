using System.IO;
using System.Collections;

namespace Resizer
{
	/// <summary>
	/// 拡大縮小割合 (%) で指定
	/// </summary>
	public class ResizeRate : ResizeSetting
	{
		/// <summary>
		/// 画面の値 (Setting.height, Setting.width) から作成
		/// </summary>
		public ResizeRate() : base(Setting.height, Setting.width)
		{
		}

		/// <summary>
		/// 設定ファイルの値から作成
		/// </summary>
		public ResizeRate(Hashtable hash) : base(hash)
		{
		}

		protected override double getRate(string value, int size)
		{
			return double.Parse(value) / 100;
		}

		public override void writeIniFile(StreamWriter sw)
		{
			sw.WriteLine("setting.resize.type=rate");
		}
	} // public class ResizeRate : ResizeSetting
} // namespace Resizer
