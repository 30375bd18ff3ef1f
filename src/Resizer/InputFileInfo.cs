namespace Resizer
{
	/// <summary>
	/// 入力ファイル情報
	/// </summary>
	public class InputFileInfo
	{
		/// <summary>
		/// 入力ファイルのパス
		/// </summary>
		public string filepath;
		/// <summary>
		/// ドロップされたパスの親フォルダ
		/// </summary>
		public string rootpath;

		public InputFileInfo(string filepath, string rootpath)
		{
			this.filepath = filepath;
			this.rootpath = rootpath;
		}
	} // public class InputFileInfo
} // namespace Resizer
