using System.IO;

namespace Resizer
{
	/// <summary>
	/// ファイル名の変換
	/// %s : 出力フォルダ + 入力ルートからのサブフォルダ
	/// %f : 元のファイル名 (拡張子なし)
	/// %E : 出力形式の拡張子 (Original の場合は元の拡張子)
	/// %n : 出力番号
	/// "\" はフォルダの区切り
	/// </summary>
	public class FileNameParser
	{
		private FileNameParserParams param;

		public FileNameParser(FileNameParserParams param)
		{
			this.param = param;
		}

		/// <summary>
		/// 出力形式の拡張子
		/// </summary>
		private string getExtension()
		{
			switch (Setting.outputFileType)
			{
				case Setting.OutputFileType.Jpeg:
					return "jpg";
				case Setting.OutputFileType.Png:
					return "png";
				case Setting.OutputFileType.Bitmap:
					return "bmp";
				default:
					return Path.GetExtension(param.orgFileName).TrimStart('.');
			}
		}

		/// <summary>
		/// 出力ファイルパスの取得
		/// </summary>
		public string getFileName()
		{
			string folder = Path.GetDirectoryName(param.orgFileName);
			string subFolder = folder.Substring(param.inputFolder.Length).TrimStart(Path.DirectorySeparatorChar);
			string fileName = param.pattern.Replace('\\', Path.DirectorySeparatorChar);
			fileName = fileName.Replace("%f", Path.GetFileNameWithoutExtension(param.orgFileName));
			fileName = fileName.Replace("%E", getExtension());
			fileName = fileName.Replace("%n", param.outputCount.ToString());
			return fileName.Replace("%s", Path.Combine(param.outputFolder, subFolder));
		}
	} // public class FileNameParser
} // namespace Resizer
