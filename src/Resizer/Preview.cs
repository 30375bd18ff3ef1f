/*
 * Shows one bitmap zoomed to fit the window. Each call to view swaps in a fresh copy and disposes
 * the previous copy only after the picture box points at the new one.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Resizer
{
	/// <summary>
	/// プレビューフォーム
	/// </summary>
	public class Preview : System.Windows.Forms.Form
	{
		private System.Windows.Forms.PictureBox pictureBox;

		public Preview()
		{
			InitializeComponent();
		}

		#region Windows フォーム デザイナで生成されたコード

		private void InitializeComponent()
		{
			this.pictureBox = new System.Windows.Forms.PictureBox();
			this.SuspendLayout();
			// 
			// pictureBox
			// 
			this.pictureBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pictureBox.Name = "pictureBox";
			this.pictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
			this.pictureBox.TabIndex = 0;
			this.pictureBox.TabStop = false;
			// 
			// Preview
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
			this.ClientSize = new System.Drawing.Size(320, 240);
			this.Controls.Add(this.pictureBox);
			this.Name = "Preview";
			this.Text = "プレビュー";
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// 画像を表示する。呼び出し元がすぐ破棄するので複製を持つ。
		/// </summary>
		public void view(Bitmap bitmap)
		{
			Image old = pictureBox.Image;
			pictureBox.Image = new Bitmap(bitmap);
			if (old != null) old.Dispose();
		}
	} // public class Preview : System.Windows.Forms.Form
} // namespace Resizer
