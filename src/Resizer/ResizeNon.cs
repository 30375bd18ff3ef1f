using System.IO;

namespace Resizer
{
	/// <summary>
	/// サイズを変更しない
	/// </summary>
	public class ResizeNon : ResizeSetting
	{
		public override void writeIniFile(StreamWriter sw)
		{
			sw.WriteLine("setting.resize.type=non");
		}
	} // public class ResizeNon : ResizeSetting
} // namespace Resizer
