using System.Drawing;

namespace Resizer
{
	/// <summary>
	/// ファイル名変換のパラメータ
	/// </summary>
	public class FileNameParserParams
	{
		/// <summary>
		/// 入力ルートフォルダ
		/// </summary>
		public string inputFolder;
		/// <summary>
		/// 出力フォルダ
		/// </summary>
		public string outputFolder;
		/// <summary>
		/// ファイル名の変換式
		/// </summary>
		public string pattern;
		/// <summary>
		/// 元のファイルパス
		/// </summary>
		public string orgFileName;
		/// <summary>
		/// 変換する画像
		/// </summary>
		public Bitmap bitmap;
		/// <summary>
		/// 出力番号
		/// </summary>
		public int outputCount;
	} // public class FileNameParserParams
} // namespace Resizer
