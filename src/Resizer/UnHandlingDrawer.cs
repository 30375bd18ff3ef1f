using System;
using System.Drawing;

namespace Resizer
{
	/// <summary>
	/// 対応していない形式 (何も書き出さない)
	/// </summary>
	public class UnHandlingDrawer : ImageDrawer
	{
		protected override void save(Bitmap image, string path)
		{
			throw new NotSupportedException("対応していない画像形式です。");
		}
	} // public class UnHandlingDrawer : ImageDrawer
} // namespace Resizer
