/*
 * Dialog for the settings kept in Setting. The constructor fills the two combo boxes and loads
 * every current value into the controls. OK writes every control back to Setting and sets
 * DialogResult to close the dialog. Cancel closes it through its button's DialogResult without
 * touching Setting.
 */
using System;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Resizer
{
	/// <summary>
	/// オプション設定フォーム
	/// </summary>
	public class Options : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox txtFilePattern;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox txtInputFilePattern;
		private System.Windows.Forms.CheckBox chkExeclusiveTargetCopy;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.ComboBox cmbOutputFileType;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.ComboBox cmbAlgorithm;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.NumericUpDown numJpegQuality;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;

		public Options()
		{
			InitializeComponent();
			// Only these eight modes are offered, and the combo holds their display names rather
			// than the enum values.
			foreach (InterpolationMode mode in new InterpolationMode[] {
				InterpolationMode.Default, InterpolationMode.Low, InterpolationMode.High,
				InterpolationMode.NearestNeighbor, InterpolationMode.Bilinear, InterpolationMode.Bicubic,
				InterpolationMode.HighQualityBilinear, InterpolationMode.HighQualityBicubic})
			{
				cmbAlgorithm.Items.Add(Setting.getInterpolationModeName(mode));
			}
			// The output-type combo holds the enum values themselves, so selecting and reading it
			// needs no name lookup.
			cmbOutputFileType.Items.AddRange(new object[] {
				Setting.OutputFileType.Original, Setting.OutputFileType.Jpeg,
				Setting.OutputFileType.Png, Setting.OutputFileType.Bitmap});
			txtFilePattern.Text = Setting.filePattern;
			txtInputFilePattern.Text = Setting.inputFilePattern;
			chkExeclusiveTargetCopy.Checked = Setting.execlusiveTargetCopy;
			cmbOutputFileType.SelectedItem = Setting.outputFileType;
			// Selection is by display name because the items are those strings; the OK handler
			// maps the name back with getInterpolationMode.
			cmbAlgorithm.SelectedItem = Setting.getInterpolationModeName(Setting.algorithm);
			// NumericUpDown keeps its default range of 0 to 100 here, and a stored quality outside
			// it makes this assignment throw ArgumentOutOfRangeException.
			numJpegQuality.Value = Setting.jpgSetting.quality;
		}

		#region Windows フォーム デザイナで生成されたコード

		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.txtFilePattern = new System.Windows.Forms.TextBox();
			this.label2 = new System.Windows.Forms.Label();
			this.txtInputFilePattern = new System.Windows.Forms.TextBox();
			this.chkExeclusiveTargetCopy = new System.Windows.Forms.CheckBox();
			this.label3 = new System.Windows.Forms.Label();
			this.cmbOutputFileType = new System.Windows.Forms.ComboBox();
			this.label4 = new System.Windows.Forms.Label();
			this.cmbAlgorithm = new System.Windows.Forms.ComboBox();
			this.label5 = new System.Windows.Forms.Label();
			this.numJpegQuality = new System.Windows.Forms.NumericUpDown();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.numJpegQuality)).BeginInit();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(12, 15);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(120, 16);
			this.label1.TabIndex = 0;
			this.label1.Text = "出力ファイル名";
			// 
			// txtFilePattern
			// 
			this.txtFilePattern.Location = new System.Drawing.Point(140, 12);
			this.txtFilePattern.Name = "txtFilePattern";
			this.txtFilePattern.Size = new System.Drawing.Size(160, 19);
			this.txtFilePattern.TabIndex = 1;
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(12, 43);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(120, 16);
			this.label2.TabIndex = 2;
			this.label2.Text = "入力ファイル (正規表現)";
			// 
			// txtInputFilePattern
			// 
			this.txtInputFilePattern.Location = new System.Drawing.Point(140, 40);
			this.txtInputFilePattern.Name = "txtInputFilePattern";
			this.txtInputFilePattern.Size = new System.Drawing.Size(160, 19);
			this.txtInputFilePattern.TabIndex = 3;
			// 
			// chkExeclusiveTargetCopy
			// 
			this.chkExeclusiveTargetCopy.Location = new System.Drawing.Point(12, 66);
			this.chkExeclusiveTargetCopy.Name = "chkExeclusiveTargetCopy";
			this.chkExeclusiveTargetCopy.Size = new System.Drawing.Size(288, 24);
			this.chkExeclusiveTargetCopy.TabIndex = 4;
			this.chkExeclusiveTargetCopy.Text = "変換対象外のファイルもコピーする。";
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(12, 99);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(120, 16);
			this.label3.TabIndex = 5;
			this.label3.Text = "出力ファイル形式";
			// 
			// cmbOutputFileType
			// 
			this.cmbOutputFileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbOutputFileType.Location = new System.Drawing.Point(140, 96);
			this.cmbOutputFileType.Name = "cmbOutputFileType";
			this.cmbOutputFileType.Size = new System.Drawing.Size(160, 20);
			this.cmbOutputFileType.TabIndex = 6;
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(12, 127);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(120, 16);
			this.label4.TabIndex = 7;
			this.label4.Text = "補間モード";
			// 
			// cmbAlgorithm
			// 
			this.cmbAlgorithm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbAlgorithm.Location = new System.Drawing.Point(140, 124);
			this.cmbAlgorithm.Name = "cmbAlgorithm";
			this.cmbAlgorithm.Size = new System.Drawing.Size(160, 20);
			this.cmbAlgorithm.TabIndex = 8;
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(12, 155);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(120, 16);
			this.label5.TabIndex = 9;
			this.label5.Text = "Jpeg画質";
			// 
			// numJpegQuality
			// 
			this.numJpegQuality.Location = new System.Drawing.Point(140, 152);
			this.numJpegQuality.Name = "numJpegQuality";
			this.numJpegQuality.Size = new System.Drawing.Size(60, 19);
			this.numJpegQuality.TabIndex = 10;
			// 
			// btnOK
			// 
			this.btnOK.Location = new System.Drawing.Point(134, 186);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(80, 24);
			this.btnOK.TabIndex = 11;
			this.btnOK.Text = "OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(220, 186);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(80, 24);
			this.btnCancel.TabIndex = 12;
			this.btnCancel.Text = "キャンセル";
			// 
			// Options
			// 
			this.AcceptButton = this.btnOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(312, 222);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.numJpegQuality);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.cmbAlgorithm);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.cmbOutputFileType);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.chkExeclusiveTargetCopy);
			this.Controls.Add(this.txtInputFilePattern);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.txtFilePattern);
			this.Controls.Add(this.label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "Options";
			this.Text = "オプション設定";
			((System.ComponentModel.ISupportInitialize)(this.numJpegQuality)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// OK ボタン : 設定に反映して閉じる。
		/// </summary>
		private void btnOK_Click(object sender, System.EventArgs e)
		{
			Setting.filePattern = txtFilePattern.Text;
			Setting.inputFilePattern = txtInputFilePattern.Text;
			Setting.execlusiveTargetCopy = chkExeclusiveTargetCopy.Checked;
			// The cast holds because every item added to this combo is a Setting.OutputFileType
			// value.
			Setting.outputFileType = (Setting.OutputFileType)cmbOutputFileType.SelectedItem;
			Setting.algorithm = Setting.getInterpolationMode((string)cmbAlgorithm.SelectedItem);
			Setting.jpgSetting.quality = (int)numJpegQuality.Value;
			// Setting DialogResult on a form shown with ShowDialog closes it and makes ShowDialog
			// return OK.
			DialogResult = DialogResult.OK;
		}
	} // public class Options : System.Windows.Forms.Form
} // namespace Resizer
