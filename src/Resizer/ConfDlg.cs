/*
 * A modal question shown when an output file already exists. The constructor puts the path into a
 * read-only text box. Each of the four buttons goes through answer, which stores its choice and
 * closes the form. The caller reads that choice with getResult once the dialog has returned.
 * Closing the window any other way leaves the preset NOT_OVERWRITE in place.
 */
using System;
using System.Windows.Forms;

namespace Resizer
{
	/// <summary>
	/// 上書き確認ダイアログ
	/// </summary>
	public class ConfDlg : System.Windows.Forms.Form
	{
		/// <summary>
		/// 上書き確認の結果
		/// </summary>
		public enum OverwriteConfirmResult { OVERWRITE, NOT_OVERWRITE, ALL_OVERWRITE, CANCEL };

		/// <summary>
		/// ボタンを押さずに閉じた場合は上書きしない。
		/// </summary>
		private OverwriteConfirmResult result = OverwriteConfirmResult.NOT_OVERWRITE;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox txtOutputFile;
		private System.Windows.Forms.Button btnOverwrite;
		private System.Windows.Forms.Button btnNotOverwrite;
		private System.Windows.Forms.Button btnAllOverwrite;
		private System.Windows.Forms.Button btnCancel;

		/// <param name="outputFile">出力ファイルパス</param>
		public ConfDlg(string outputFile)
		{
			InitializeComponent();
			txtOutputFile.Text = outputFile;
		}

		#region Windows フォーム デザイナで生成されたコード

		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.txtOutputFile = new System.Windows.Forms.TextBox();
			this.btnOverwrite = new System.Windows.Forms.Button();
			this.btnNotOverwrite = new System.Windows.Forms.Button();
			this.btnAllOverwrite = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(12, 12);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(340, 16);
			this.label1.TabIndex = 0;
			this.label1.Text = "出力ファイルが既に存在します。上書きしますか？";
			// 
			// txtOutputFile
			// 
			this.txtOutputFile.Location = new System.Drawing.Point(12, 34);
			this.txtOutputFile.Name = "txtOutputFile";
			this.txtOutputFile.ReadOnly = true;
			this.txtOutputFile.Size = new System.Drawing.Size(340, 19);
			this.txtOutputFile.TabIndex = 1;
			// 
			// btnOverwrite
			// 
			this.btnOverwrite.Location = new System.Drawing.Point(12, 64);
			this.btnOverwrite.Name = "btnOverwrite";
			this.btnOverwrite.Size = new System.Drawing.Size(80, 24);
			this.btnOverwrite.TabIndex = 2;
			this.btnOverwrite.Text = "上書き";
			this.btnOverwrite.Click += new System.EventHandler(this.btnOverwrite_Click);
			// 
			// btnNotOverwrite
			// 
			this.btnNotOverwrite.Location = new System.Drawing.Point(98, 64);
			this.btnNotOverwrite.Name = "btnNotOverwrite";
			this.btnNotOverwrite.Size = new System.Drawing.Size(80, 24);
			this.btnNotOverwrite.TabIndex = 3;
			this.btnNotOverwrite.Text = "スキップ";
			this.btnNotOverwrite.Click += new System.EventHandler(this.btnNotOverwrite_Click);
			// 
			// btnAllOverwrite
			// 
			this.btnAllOverwrite.Location = new System.Drawing.Point(184, 64);
			this.btnAllOverwrite.Name = "btnAllOverwrite";
			this.btnAllOverwrite.Size = new System.Drawing.Size(80, 24);
			this.btnAllOverwrite.TabIndex = 4;
			this.btnAllOverwrite.Text = "全て上書き";
			this.btnAllOverwrite.Click += new System.EventHandler(this.btnAllOverwrite_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.Location = new System.Drawing.Point(270, 64);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(80, 24);
			this.btnCancel.TabIndex = 5;
			this.btnCancel.Text = "キャンセル";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// ConfDlg
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
			this.ClientSize = new System.Drawing.Size(364, 100);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnAllOverwrite);
			this.Controls.Add(this.btnNotOverwrite);
			this.Controls.Add(this.btnOverwrite);
			this.Controls.Add(this.txtOutputFile);
			this.Controls.Add(this.label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "ConfDlg";
			this.Text = "上書き確認";
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// 確認結果の取得
		/// </summary>
		public OverwriteConfirmResult getResult()
		{
			return result;
		}

		/// <summary>
		/// 結果を設定して閉じる。
		/// </summary>
		private void answer(OverwriteConfirmResult result)
		{
			// The choice is stored before Close, so a caller that reads getResult after ShowDialog
			// returns sees it.
			this.result = result;
			Close();
		}

		private void btnOverwrite_Click(object sender, System.EventArgs e)
		{
			answer(OverwriteConfirmResult.OVERWRITE);
		}

		private void btnNotOverwrite_Click(object sender, System.EventArgs e)
		{
			answer(OverwriteConfirmResult.NOT_OVERWRITE);
		}

		private void btnAllOverwrite_Click(object sender, System.EventArgs e)
		{
			answer(OverwriteConfirmResult.ALL_OVERWRITE);
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			answer(OverwriteConfirmResult.CANCEL);
		}
	} // public class ConfDlg : System.Windows.Forms.Form
} // namespace Resizer
