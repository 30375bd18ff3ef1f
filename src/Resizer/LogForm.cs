/*
 * A window that lists each object given to addLog. The list box shows each one through its
 * ToString and scrolls sideways for long lines.
 */
using System;
using System.Windows.Forms;

namespace Resizer
{
	/// <summary>
	/// 変換できなかったファイルのログフォーム
	/// </summary>
	public class LogForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.ListBox lstLog;

		public LogForm()
		{
			InitializeComponent();
		}

		#region Windows フォーム デザイナで生成されたコード

		private void InitializeComponent()
		{
			this.lstLog = new System.Windows.Forms.ListBox();
			this.SuspendLayout();
			// 
			// lstLog
			// 
			this.lstLog.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lstLog.HorizontalScrollbar = true;
			this.lstLog.Name = "lstLog";
			this.lstLog.TabIndex = 0;
			// 
			// LogForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
			this.ClientSize = new System.Drawing.Size(480, 240);
			this.Controls.Add(this.lstLog);
			this.Name = "LogForm";
			this.Text = "ログ";
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// ログを１行追加
		/// </summary>
		public void addLog(object message)
		{
			lstLog.Items.Add(message);
		}
	} // public class LogForm : System.Windows.Forms.Form
} // namespace Resizer
