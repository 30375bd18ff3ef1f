/*
 * Keeps height and width as the raw strings that were entered and parses them only when an image
 * is sized. Subclasses turn a string into a scale factor by overriding getRate; the base returns
 * 1, so a subclass without an override keeps the size. getSize chooses the factors from which
 * fields are non-empty. resize draws the source into a new bitmap of that size, and the caller
 * owns and disposes it.
 */
#region Imports

using System;
using System.IO;
using System.Drawing;
using System.Collections;

#endregion

namespace Resizer
{
	/// <summary>
	/// リサイズ設定
	/// </summary>
	public abstract class ResizeSetting
	{
		/// <summary>
		/// 高さ (空の場合は幅の割合を適用)
		/// </summary>
		protected string height = "";
		/// <summary>
		/// 横幅 (空の場合は高さの割合を適用)
		/// </summary>
		protected string width = "";

		protected ResizeSetting()
		{
		}

		/// <summary>
		/// 数値は画像のリサイズ時に読む。
		/// </summary>
		protected ResizeSetting(string height, string width)
		{
			this.height = height;
			this.width = width;
		}

		/// <summary>
		/// 設定ファイルの値から作成
		/// </summary>
		protected ResizeSetting(Hashtable hash) : this((string)hash["setting.resize.height"], (string)hash["setting.resize.width"])
		{
		}

		/// <summary>
		/// 設定ファイルへの書き出し
		/// </summary>
		public abstract void writeIniFile(StreamWriter sw);

		/// <summary>
		/// 入力された値から拡大縮小割合を求める。
		/// </summary>
		/// <param name="value">入力値</param>
		/// <param name="size">元画像の高さまたは横幅</param>
		protected virtual double getRate(string value, int size)
		{
			return 1;
		}

		/// <summary>
		/// 高さ・横幅の指定方法
		/// </summary>
		private InHeightWidth getInHeightWidth()
		{
			// Each non-empty field adds its own flag; both fields empty stays Non, which no case
			// handles, so both rates remain 1.
			InHeightWidth inHeightWidth = InHeightWidth.Non;
			if (height != "") inHeightWidth |= InHeightWidth.HeightOnly;
			if (width != "") inHeightWidth |= InHeightWidth.WidthOnly;
			return inHeightWidth;
		}

		/// <summary>
		/// 出力サイズの取得
		/// </summary>
		public Size getSize(Size src)
		{
			double heightRate = 1;
			double widthRate = 1;
			switch (getInHeightWidth())
			{
				case InHeightWidth.HeightOnly:
					// With one field given, both sides get the same factor, keeping the aspect
					// ratio: with ResizeDirect and height "100", a 400x200 image gives 100/200 =
					// 0.5, so 200x100.
					heightRate = widthRate = getRate(height, src.Height); break;
				case InHeightWidth.WidthOnly:
					heightRate = widthRate = getRate(width, src.Width); break;
				case InHeightWidth.Both:
					heightRate = getRate(height, src.Height);
					widthRate = getRate(width, src.Width); break;
			}
			// Math.Round rounds halves to even, so 5 × 0.5 = 2.5 becomes 2 and 7 × 0.5 = 3.5
			// becomes 4.
			return new Size((int)Math.Round(src.Width * widthRate), (int)Math.Round(src.Height * heightRate));
		}

		/// <summary>
		/// Setting.algorithm で補間したリサイズ後の画像を返す。
		/// </summary>
		public Bitmap resize(Bitmap src)
		{
			Size size = getSize(src.Size);
			Bitmap dest = new Bitmap(size.Width, size.Height);
			using (Graphics g = Graphics.FromImage(dest))
			{
				g.InterpolationMode = Setting.algorithm;
				g.DrawImage(src, 0, 0, size.Width, size.Height);
			}
			return dest;
		}
	} // public abstract class ResizeSetting
} // namespace Resizer
