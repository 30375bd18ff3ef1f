/*
 * A progress window. The caller sets the total with setConvertCount and then reports finished
 * files with progressCount. Cancel is forwarded to mainForm.convertCancel, so mainForm must be set
 * before the button can be clicked.
 */
using System;
using System.Windows.Forms;

namespace Resizer
{
	/// <summary>
	/// 変換の進捗フォーム
	/// </summary>
	public class ConvertProgress : System.Windows.Forms.Form
	{
		/// <summary>
		/// キャンセルを通知するメインフォーム
		/// </summary>
		public MainForm mainForm;
		private System.Windows.Forms.ProgressBar progressBar;
		private System.Windows.Forms.Button btnCancel;

		public ConvertProgress()
		{
			InitializeComponent();
		}

		#region Windows フォーム デザイナで生成されたコード

		private void InitializeComponent()
		{
			this.progressBar = new System.Windows.Forms.ProgressBar();
			this.btnCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// progressBar
			// 
			this.progressBar.Location = new System.Drawing.Point(12, 12);
			this.progressBar.Name = "progressBar";
			this.progressBar.Size = new System.Drawing.Size(266, 20);
			this.progressBar.TabIndex = 0;
			// 
			// btnCancel
			// 
			this.btnCancel.Location = new System.Drawing.Point(104, 42);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(80, 24);
			this.btnCancel.TabIndex = 1;
			this.btnCancel.Text = "キャンセル";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// ConvertProgress
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
			this.ClientSize = new System.Drawing.Size(290, 76);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.progressBar);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "ConvertProgress";
			this.Text = "変換中";
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// 変換対象数を設定
		/// </summary>
		public void setConvertCount(int count)
		{
			progressBar.Maximum = count;
		}

		/// <summary>
		/// 変換済み数を設定
		/// </summary>
		public void progressCount(int count)
		{
			// ProgressBar throws ArgumentOutOfRangeException for a value outside Minimum..Maximum,
			// so the total must be set first.
			progressBar.Value = count;
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			mainForm.convertCancel();
		}
	} // public class ConvertProgress : System.Windows.Forms.Form
} // namespace Resizer
