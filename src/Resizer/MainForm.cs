/*
 * Runs a batch image converter window: files or folders dropped on the drop label are gathered,
 * optionally including subfolders, and each file is loaded as a Bitmap, redrawn by the drawer that
 * Setting supplies, and written to its output path. Files that do not load as images, or that
 * Setting does not select for conversion, are copied instead when Setting.execlusiveTargetCopy is
 * set. The controls and the static Setting class are kept in step: init loads the ini file into
 * the controls, and applySetting copies the controls back before each run and again when the form
 * closes. A drop only records the paths and starts a 100 ms timer, whose tick runs the whole
 * conversion. The canceled and allOverwrite flags carry the user's choices from the overwrite
 * prompt, the progress window and form closing into the per-file loop.
 */
using System;
using System.IO;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;
using System.Collections.Generic;

namespace Resizer
{
    public class MainForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// Set by convertCancel, by a Cancel answer in checkOverWrite and by closing the form; the
        /// file loop checks it after each file, so a cancel takes effect once the current file is
        /// finished.
        /// </summary>
        private bool canceled = false;
        /// <summary>
        /// Once the user picks "all overwrite", later existing outputs in the same run are
        /// overwritten without asking; convert() clears it at the start of every run.
        /// </summary>
        private bool allOverwrite = false;
        /// <summary>
        /// Running number passed to Setting.getOutputFileName; it is reset per run and counts
        /// copied files as well as converted ones.
        /// </summary>
        private int outputCount = 0;
        /// <summary>
        /// Created only when the first error is written, so a non-null value after a run means at
        /// least one file failed.
        /// </summary>
        private LogForm logForm = null;
        /// <summary>
        /// Created on the first previewed file and reused for later ones.
        /// </summary>
        private Preview preview = null;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.MenuItem menuItem10;
        private System.Windows.Forms.MenuItem menuOptions;
        private System.Windows.Forms.MenuItem menuOptionDlg;
        private System.Windows.Forms.MenuItem menuFile;
        private System.Windows.Forms.MenuItem menuExit;
        private System.Windows.Forms.MenuItem menuHelp;
        private System.Windows.Forms.MenuItem menuHelpDlg;
        private System.Windows.Forms.MenuItem menuVersion;
        private System.Windows.Forms.Button btnOutputFolder;
        private System.Windows.Forms.TextBox txtOutputFolder;
        private System.Windows.Forms.CheckBox chkDitectSubFolder;
        private System.Windows.Forms.RadioButton rdoResizeRate;
        private System.Windows.Forms.RadioButton rdoNotResize;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.RadioButton rdoResizeDirect;
        private System.Windows.Forms.TextBox txtHeight;
        private System.Windows.Forms.TextBox txtWidth;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.CheckBox chkPreview;
        private System.Windows.Forms.Label ImageConvert;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.RadioButton rdoOutFolderSame;
        private System.Windows.Forms.RadioButton rdoOutFolderDirect;
        /// <summary>
        /// Lets the drop handler return before the conversion starts.
        /// </summary>
        private System.Windows.Forms.Timer convertDelay;

        public MainForm()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MainForm));
            this.btnOutputFolder = new System.Windows.Forms.Button();
            this.txtOutputFolder = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label9 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.txtWidth = new System.Windows.Forms.TextBox();
            this.rdoNotResize = new System.Windows.Forms.RadioButton();
            this.txtHeight = new System.Windows.Forms.TextBox();
            this.rdoResizeRate = new System.Windows.Forms.RadioButton();
            this.rdoResizeDirect = new System.Windows.Forms.RadioButton();
            this.label5 = new System.Windows.Forms.Label();
            this.mainMenu1 = new System.Windows.Forms.MainMenu();
            this.menuFile = new System.Windows.Forms.MenuItem();
            this.menuExit = new System.Windows.Forms.MenuItem();
            this.menuOptions = new System.Windows.Forms.MenuItem();
            this.menuOptionDlg = new System.Windows.Forms.MenuItem();
            this.menuHelp = new System.Windows.Forms.MenuItem();
            this.menuHelpDlg = new System.Windows.Forms.MenuItem();
            this.menuItem10 = new System.Windows.Forms.MenuItem();
            this.menuVersion = new System.Windows.Forms.MenuItem();
            this.chkDitectSubFolder = new System.Windows.Forms.CheckBox();
            this.chkPreview = new System.Windows.Forms.CheckBox();
            this.ImageConvert = new System.Windows.Forms.Label();
            this.rdoOutFolderSame = new System.Windows.Forms.RadioButton();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.rdoOutFolderDirect = new System.Windows.Forms.RadioButton();
            this.convertDelay = new System.Windows.Forms.Timer(this.components);
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnOutputFolder
            // 
            this.btnOutputFolder.Location = new System.Drawing.Point(258, 70);
            this.btnOutputFolder.Name = "btnOutputFolder";
            this.btnOutputFolder.Size = new System.Drawing.Size(26, 22);
            this.btnOutputFolder.TabIndex = 13;
            this.btnOutputFolder.Text = "...";
            this.btnOutputFolder.Click += new System.EventHandler(this.btnOutputFolder_Click);
            // 
            // txtOutputFolder
            // 
            this.txtOutputFolder.Location = new System.Drawing.Point(17, 70);
            this.txtOutputFolder.Name = "txtOutputFolder";
            this.txtOutputFolder.Size = new System.Drawing.Size(232, 19);
            this.txtOutputFolder.TabIndex = 3;
            this.txtOutputFolder.Text = @"C:\abc";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(9, 53);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(89, 16);
            this.label2.TabIndex = 5;
            this.label2.Text = "出力フォルダ";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label9);
            this.groupBox1.Controls.Add(this.label8);
            this.groupBox1.Controls.Add(this.txtWidth);
            this.groupBox1.Controls.Add(this.rdoNotResize);
            this.groupBox1.Controls.Add(this.txtHeight);
            this.groupBox1.Controls.Add(this.rdoResizeRate);
            this.groupBox1.Controls.Add(this.rdoResizeDirect);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Location = new System.Drawing.Point(9, 114);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(305, 155);
            this.groupBox1.TabIndex = 6;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "出力イメージ設定";
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(183, 84);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(22, 24);
            this.label9.TabIndex = 14;
            this.label9.Text = "幅";
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(183, 54);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(43, 23);
            this.label8.TabIndex = 13;
            this.label8.Text = "高さ";
            // 
            // txtWidth
            // 
            this.txtWidth.Enabled = false;
            this.txtWidth.Location = new System.Drawing.Point(234, 84);
            this.txtWidth.Name = "txtWidth";
            this.txtWidth.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.txtWidth.Size = new System.Drawing.Size(49, 19);
            this.txtWidth.TabIndex = 12;
            this.txtWidth.Text = "100";
            // 
            // rdoNotResize
            // 
            this.rdoNotResize.Checked = true;
            this.rdoNotResize.Location = new System.Drawing.Point(6, 23);
            this.rdoNotResize.Name = "rdoNotResize";
            this.rdoNotResize.Size = new System.Drawing.Size(142, 24);
            this.rdoNotResize.TabIndex = 11;
            this.rdoNotResize.TabStop = true;
            this.rdoNotResize.Text = "サイズを変更しない";
            this.rdoNotResize.CheckedChanged += new System.EventHandler(this.rdoNotResize_CheckedChanged);
            // 
            // txtHeight
            // 
            this.txtHeight.Enabled = false;
            this.txtHeight.Location = new System.Drawing.Point(234, 54);
            this.txtHeight.Name = "txtHeight";
            this.txtHeight.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.txtHeight.Size = new System.Drawing.Size(49, 19);
            this.txtHeight.TabIndex = 8;
            this.txtHeight.Text = "100";
            // 
            // rdoResizeRate
            // 
            this.rdoResizeRate.Location = new System.Drawing.Point(6, 54);
            this.rdoResizeRate.Name = "rdoResizeRate";
            this.rdoResizeRate.Size = new System.Drawing.Size(142, 23);
            this.rdoResizeRate.TabIndex = 7;
            this.rdoResizeRate.Text = "拡大縮小割合 (%)";
            // 
            // rdoResizeDirect
            // 
            this.rdoResizeDirect.Location = new System.Drawing.Point(6, 84);
            this.rdoResizeDirect.Name = "rdoResizeDirect";
            this.rdoResizeDirect.Size = new System.Drawing.Size(164, 25);
            this.rdoResizeDirect.TabIndex = 6;
            this.rdoResizeDirect.Text = "サイズ直接指定 (Pixel)";
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(99, 117);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(198, 31);
            this.label5.TabIndex = 5;
            this.label5.Text = "片方のフィールドが空の場合、拡大縮小割合を計算し適用します。";
            // 
            // mainMenu1
            // 
            this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuFile,
            this.menuOptions,
            this.menuHelp});
            // 
            // menuFile
            // 
            this.menuFile.Index = 0;
            this.menuFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuExit});
            this.menuFile.Text = "ファイル(&F)";
            // 
            // menuExit
            // 
            this.menuExit.Index = 0;
            this.menuExit.Text = "終了(&E)";
            this.menuExit.Click += new System.EventHandler(this.menuExit_Click);
            // 
            // menuOptions
            // 
            this.menuOptions.Index = 1;
            this.menuOptions.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuOptionDlg});
            this.menuOptions.Text = "オプション(&O)";
            // 
            // menuOptionDlg
            // 
            this.menuOptionDlg.Index = 0;
            this.menuOptionDlg.Text = "オプション設定（&S) ...";
            this.menuOptionDlg.Click += new System.EventHandler(this.menuOptionDlg_Click);
            // 
            // menuHelp
            // 
            this.menuHelp.Index = 2;
            this.menuHelp.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuHelpDlg,
            this.menuItem10,
            this.menuVersion});
            this.menuHelp.Text = "ヘルプ(&H)";
            // 
            // menuHelpDlg
            // 
            this.menuHelpDlg.Index = 0;
            this.menuHelpDlg.Text = "ヘルプ(&H) ...";
            this.menuHelpDlg.Click += new System.EventHandler(this.menuHelpDlg_Click);
            // 
            // menuItem10
            // 
            this.menuItem10.Index = 1;
            this.menuItem10.Text = "-";
            // 
            // menuVersion
            // 
            this.menuVersion.Index = 2;
            this.menuVersion.Text = "バージョン(&V) ...";
            this.menuVersion.Click += new System.EventHandler(this.menuVersion_Click);
            // 
            // chkDitectSubFolder
            // 
            this.chkDitectSubFolder.Checked = true;
            this.chkDitectSubFolder.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkDitectSubFolder.Location = new System.Drawing.Point(13, 310);
            this.chkDitectSubFolder.Name = "chkDitectSubFolder";
            this.chkDitectSubFolder.Size = new System.Drawing.Size(163, 24);
            this.chkDitectSubFolder.TabIndex = 10;
            this.chkDitectSubFolder.Text = "サブフォルダも検索する。";
            // 
            // chkPreview
            // 
            this.chkPreview.Location = new System.Drawing.Point(9, 273);
            this.chkPreview.Name = "chkPreview";
            this.chkPreview.Size = new System.Drawing.Size(169, 23);
            this.chkPreview.TabIndex = 11;
            this.chkPreview.Text = "プレビューを表示する。";
            this.chkPreview.Visible = false;
            // 
            // ImageConvert
            // 
            this.ImageConvert.AllowDrop = true;
            this.ImageConvert.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.ImageConvert.Location = new System.Drawing.Point(184, 275);
            this.ImageConvert.Name = "ImageConvert";
            this.ImageConvert.Size = new System.Drawing.Size(121, 55);
            this.ImageConvert.TabIndex = 12;
            this.ImageConvert.Text = "変換するファイル、またはフォルダごとここにドラッグ";
            this.ImageConvert.Click += new System.EventHandler(this.ImageConvert_Click);
            this.ImageConvert.DragEnter += new System.Windows.Forms.DragEventHandler(this.ImageConvert_DragEnter);
            this.ImageConvert.DragDrop += new System.Windows.Forms.DragEventHandler(this.ImageConvert_DragDrop);
            // 
            // rdoOutFolderSame
            // 
            this.rdoOutFolderSame.Checked = true;
            this.rdoOutFolderSame.Location = new System.Drawing.Point(9, 26);
            this.rdoOutFolderSame.Name = "rdoOutFolderSame";
            this.rdoOutFolderSame.Size = new System.Drawing.Size(133, 18);
            this.rdoOutFolderSame.TabIndex = 14;
            this.rdoOutFolderSame.TabStop = true;
            this.rdoOutFolderSame.Text = "入力フォルダと同じ";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.rdoOutFolderDirect);
            this.groupBox2.Controls.Add(this.rdoOutFolderSame);
            this.groupBox2.Controls.Add(this.label2);
            this.groupBox2.Controls.Add(this.btnOutputFolder);
            this.groupBox2.Controls.Add(this.txtOutputFolder);
            this.groupBox2.Location = new System.Drawing.Point(9, 9);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(302, 97);
            this.groupBox2.TabIndex = 15;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "出力フォルダ設定";
            // 
            // rdoOutFolderDirect
            // 
            this.rdoOutFolderDirect.Location = new System.Drawing.Point(151, 26);
            this.rdoOutFolderDirect.Name = "rdoOutFolderDirect";
            this.rdoOutFolderDirect.Size = new System.Drawing.Size(116, 18);
            this.rdoOutFolderDirect.TabIndex = 15;
            this.rdoOutFolderDirect.Text = "直接指定する";
            this.rdoOutFolderDirect.CheckedChanged += new System.EventHandler(this.rdoOutFolderDirect_CheckedChanged);
            // 
            // convertDelay
            // 
            this.convertDelay.Tick += new System.EventHandler(this.convertDelay_Tick);
            // 
            // MainForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
            this.ClientSize = new System.Drawing.Size(322, 361);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.ImageConvert);
            this.Controls.Add(this.chkPreview);
            this.Controls.Add(this.chkDitectSubFolder);
            this.Controls.Add(this.groupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximumSize = new System.Drawing.Size(328, 393);
            this.Menu = this.mainMenu1;
            this.MinimumSize = new System.Drawing.Size(328, 393);
            this.Name = "MainForm";
            this.Text = "Resizer";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.MainForm_Closing);
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.Closed += new System.EventHandler(this.MainForm_Closed);
            this.groupBox1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main() 
        {
            Application.Run(new MainForm());
        }

        /// <summary>
        /// オプションメニューをクリック。
        /// </summary>
        private void menuOptionDlg_Click(object sender, System.EventArgs e)
        {
            // Shown modally; any settings it changes take effect through Setting on the next
            // applySetting and run.
            Form optionDlg = new Options();
            optionDlg.ShowDialog();
        }
        /// <summary>
        /// 終了メニューをクリック。
        /// </summary>
        private void menuExit_Click(object sender, System.EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// 変換実行。
        /// </summary>
        private void convert()
        {
            // Both flags are reset so an "all overwrite" or cancel from an earlier run does not
            // carry over into this one.
            allOverwrite = false;
            canceled = false;
            if (!check())
            {
                return;
            }
            // Setting is filled from the controls before any file is read, because getFiles and
            // the per-file code read Setting, not the controls.
            applySetting();
            ConvertProgress progressForm = new ConvertProgress();
            try
            {
                // プログレスバーを表示
                progressForm.mainForm = this;
                // Shown modelessly so this method keeps running, and given a reference to this
                // form before it is shown.
                progressForm.Show();
                // 変換実行
                convert(progressForm);
            }
            catch (Exception e)
            {
                // Only errors that escape the run end up here, for example from listing folders;
                // per-file failures are caught and logged inside convertImage instead.
                MessageBox.Show(e.Message, Setting.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            finally
            {
                // プログレスバーを終了
                if (progressForm != null)
                {
                    // Runs on success, cancel and error alike, so neither the progress window nor
                    // the preview outlives the run.
                    progressForm.Close();
                }
                if (preview != null)
                {
                    preview.Close();
                }
            }
        }
        /// <summary>
        /// 値をチェック。
        /// </summary>
        private bool check()
        {
            // The only check made: an empty folder box is rejected when direct output is chosen,
            // and nothing is checked when output goes to the input folder.
            if (rdoOutFolderDirect.Checked && txtOutputFolder.Text == "")
            {
                MessageBox.Show("出力フォルダが選択されていません。", Setting.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }
            return true;
        }
        /// <summary>
        /// 設定を反映する。
        /// </summary>
        private void applySetting()
        {
            // Height and width are stored as text; the resize strategy is picked from the radio
            // buttons, with ResizeDirect taken whenever neither of the other two is checked.
            Setting.outputFolderPath = txtOutputFolder.Text;
            Setting.detectSubFolder = chkDitectSubFolder.Checked;
            Setting.height = txtHeight.Text;
            Setting.width = txtWidth.Text;
            if (rdoNotResize.Checked)
            {
                Setting.resize = new ResizeNon();
            }
            else if (rdoResizeRate.Checked)
            {
                Setting.resize = new ResizeRate();
            }
            else
            {
                Setting.resize = new ResizeDirect();
            }
            Setting.specifyOutputFolder = rdoOutFolderDirect.Checked;
        }
        /// <summary>
        /// サイズを変更しないチェックボックスの値が変更された場合。
        /// </summary>
        private void rdoNotResize_CheckedChanged(object sender, System.EventArgs e)
        {
            // All three resize radios share groupBox1, so this one handler covers both other
            // choices: the size boxes are enabled only when resizing is selected.
            if (rdoNotResize.Checked)
            {
                txtHeight.Enabled = false;
                txtWidth.Enabled = false;
            }
            else
            {
                txtHeight.Enabled = true;
                txtWidth.Enabled = true;
            }
        }

        /// <summary>
        /// 変換をキャンセルする。
        /// </summary>
        public void convertCancel()
        {
            // Only sets the flag; the loop in convert(progress) notices it after the current file.
            this.canceled = true;
        }

        /// <summary>
        /// 変換実行。
        /// </summary>
        /// <param name="progress">プログレスバーフォーム</param>
        public void convert(ConvertProgress progress)
        {
            // 初期化
            this.outputCount = 0;
            // Cleared so that the log shown at the end holds only this run's errors.
            this.logForm = null;
            // Lets the progress window paint before the file walk, which can take a while on large
            // folders.
            Application.DoEvents();
            // 出力ファイルリストを取得
            List<InputFileInfo> inputFileList = getFiles();
            // 出力処理
            System.Collections.IEnumerator enumerator = inputFileList.GetEnumerator();
            int done = 0;
            // 変換対象数をプログレスに設定。
            progress.setConvertCount(inputFileList.Count);
            // Files are handled in the order getFiles collected them: each dropped item, then its
            // files, then its subfolders.
            while (enumerator.MoveNext())
            {
                // 各ファイルごとに変換
                InputFileInfo inputFile = (InputFileInfo)enumerator.Current;
                this.convertImage(inputFile);
                // Pumping messages after every file is what lets a cancel click or a window close
                // set canceled while this loop runs.
                Application.DoEvents();
                done++;
                // プログレスバーを進める
                progress.progressCount(done);
                // キャンセルされれば終了。
                if (this.canceled)
                {
                    // A cancelled run returns here, so neither the completion message nor the
                    // error log is shown.
                    MessageBox.Show("キャンセルされました。", Setting.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
            }
            // Brings this form to the front before the completion message, since the progress or
            // preview window may be on top.
            this.Activate();
            MessageBox.Show("変換が完了しました。", Setting.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information);
            // ログウィンドウを表示
            if (logForm != null)
            {
                // Shown modally, and only when writeLog recorded at least one error.
                logForm.ShowDialog();
            }
        }
        /// <summary>
        /// ファイルリストを取得する。
        /// </summary>
        /// <param name="fileList">ファイルリスト（戻り値）</param>
        /// <param name="path">パス</param>
        private void getFiles(List<InputFileInfo> fileList, String path, String rootpath)
        {
            // ファイルの場合
            if (File.Exists(path))
            {
                // A dropped file is added whatever its type; the decision to convert, copy or skip
                // it is made later in convertImage.
                fileList.Add(new InputFileInfo(path, rootpath));
                return;
            }
            // フォルダの場合
            if (!Directory.Exists(path))
            {
                // A path that is neither an existing file nor a folder is skipped without a
                // message.
                return;
            }
            // このフォルダ配下の画像を取得
            System.String[] files = Directory.GetFiles(path);
            // Every file in the folder is added, not only images.
            foreach (String p in files)
            {
                fileList.Add(new InputFileInfo(p, rootpath));
            }
            // サブフォルダを検索しない場合
            if (!Setting.detectSubFolder)
            {
                // With subfolder search off, only the files directly in the dropped folder are
                // taken.
                return;
            }
            // サブフォルダを再帰処理
            System.String[] folders = Directory.GetDirectories(path);
            foreach (String f in folders)
            {
                // The same rootpath is passed down, so files deep in a tree still record the
                // parent of the dropped item as their root.
                getFiles(fileList, f, rootpath);
            }
        }
        /// <summary>
        /// ファイルリストを取得する。
        /// </summary>
        /// <returns>ファイルリスト</returns>
        private List<InputFileInfo> getFiles()
        {
            List<InputFileInfo> fileList = new List<InputFileInfo>();
            // The root is everything before the last separator: a dropped C:\pics\trip gives root
            // C:\pics for every file found under it.
            foreach (String path in Setting.inputFolderPath)
            {
                // ルートフォルダを取得
                String rootPath = path.Substring(0, path.LastIndexOf(Path.DirectorySeparatorChar));
                // ファイルリストを取得
                getFiles(fileList, path, rootPath);
            }
            return fileList;
        }
        /// <summary>
        /// ファイル・フォルダコピーをコピーする。
        /// </summary>
        /// <param name="inputFile">入力ファイル</param>
        private void copyTarget(InputFileInfo inputFile)
        {
            // With the setting off, a file that is not converted is simply left out of the output.
            if (Setting.execlusiveTargetCopy)
            {
                // Copies take a number too, so converted and copied files share one numbering
                // sequence.
                outputCount++;
                // A 1x1 bitmap stands in for an image only so that the same naming rule applies.
                // The source extension then replaces the generated one, so a generated x.jpg for
                // memo.txt becomes x.txt, and for memo (no extension) becomes memo.
                Bitmap placeholder = new Bitmap(1, 1);
                String outputFileName = Setting.getOutputFileName(inputFile, placeholder, outputCount);
                placeholder.Dispose();
                String extensionName = Path.GetExtension(inputFile.filepath);
                outputFileName = Path.ChangeExtension(outputFileName, null);
                outputFileName = outputFileName + extensionName;
                // May show the overwrite prompt; false means skip this file, either because the
                // user declined or because the user cancelled the run.
                if (!checkOverWrite(outputFileName))
                {
                    return;
                }
                // A file whose output is the file itself is already in place: copying it onto
                // itself would empty it.
                if (outputFileName == inputFile.filepath)
                {
                    return;
                }
                // Overwrite is passed as true because any existing file has already been confirmed
                // by checkOverWrite.
                File.Copy(inputFile.filepath, outputFileName, true);
            }
        }
        /// <summary>
        /// １ファイルずつ変換する。
        /// </summary>
        /// <param name="inputFile">入力ファイル</param>
        private void convertImage(InputFileInfo inputFile)
        {
            // Declared outside the try so the finally block below can dispose it.
            Bitmap srcImage = null;
            try
            {
                // Any file GDI+ cannot open as a Bitmap is treated as a non-image and handed to
                // copyTarget.
                srcImage = new Bitmap(inputFile.filepath);
            }
            catch (Exception)
            {
                // A copy that fails is logged like a conversion that fails, and the run goes on.
                try
                {
                    copyTarget(inputFile);
                }
                catch (Exception e)
                {
                    writeLog(inputFile.filepath + " : " + e.Message);
                }
                return;
            }
            String tempFilePath = null;
            try
            {
                // A file that loads as an image but is not selected by Setting is copied rather
                // than converted; the return still passes through finally, which disposes the
                // bitmap.
                if (!Setting.convertTarget(inputFile.filepath))
                {
                    copyTarget(inputFile);
                    return;
                }
                // プレビュー
                if (chkPreview.Checked)
                {
                    if (preview == null)
                    {
                        preview = new Preview();
                    }
                    // Shown again for every file, so the window comes back if the user closed it
                    // during the run.
                    preview.Show();
                    preview.view(srcImage);
                    Application.DoEvents();
                }
                // 出力ファイルパスを取得する。
                outputCount++;
                // The counter is raised before naming, so the first output gets 1; a file later
                // skipped at the overwrite prompt still uses up its number.
                String outputFilePath = Setting.getOutputFileName(inputFile, srcImage, outputCount);
                if (!checkOverWrite(outputFilePath))
                {
                    return;
                }
                // 一時ファイルパスを取得する。
                tempFilePath = System.IO.Path.GetTempFileName();
                // 書き換え
                ImageDrawer drawer = Setting.getImageDrawer(srcImage);
                // The image is saved to a temporary file first and copied over the output only
                // after the save succeeds, so a failed save leaves an existing output file as it
                // was.
                drawer.saveImage(srcImage, tempFilePath);
                // 一時ファイルパスを変換後ファイルパスにコピーする。
                File.Copy(tempFilePath, outputFilePath, true);
            }
            catch (Exception e)
            {
                // The error is logged and the loop moves on to the next file.
                writeLog(inputFile.filepath + " : " + e.Message);
            }
            finally
            {
                // Disposing releases the handle GDI+ keeps on the source file while the Bitmap is
                // alive.
                if (srcImage != null)
                {
                    srcImage.Dispose();
                    srcImage = null;
                }
                // GetTempFileName creates the file, so it is deleted here even when the save
                // failed; a failed delete is only printed.
                if (tempFilePath != null)
                {
                    try
                    {
                        File.Delete(tempFilePath);
                    }
                    catch (Exception e)
                    {
                        Console.WriteLine(e.Message);
                    }
                }
                System.GC.Collect();
            }
        }
        /// <summary>
        /// Overwriteする場合はtrue。
        /// </summary>
        /// <param name="outputFile">出力ファイルパス</param>
        private bool checkOverWrite(String outputFile)
        {
            // ファイルが存在しない又は、全上書きを確認していない場合
            String outputFolderPath = outputFile.Substring(0, outputFile.LastIndexOf(Path.DirectorySeparatorChar));
            // 出力先フォルダが存在しない場合は、作成する。
            if (!System.IO.Directory.Exists(outputFolderPath))
            {
                // The folder is created before the overwrite question, so it exists even if the
                // file is then skipped; for C:\out\a\b.jpg this creates C:\out\a.
                System.IO.Directory.CreateDirectory(outputFolderPath);
            }
            // The prompt appears only when the output already exists and "all overwrite" has not
            // been chosen in this run.
            if (File.Exists(outputFile) && !this.allOverwrite)
            {
                ConfDlg dlg = new ConfDlg(outputFile);
                dlg.ShowDialog();
                // The result is read before Dispose, which frees the dialog.
                ConfDlg.OverwriteConfirmResult result = dlg.getResult();
                dlg.Dispose();
                switch (result)
                {
                    // 上書きする場合
                    case ConfDlg.OverwriteConfirmResult.OVERWRITE:
                        return true;
                    //上書きしない場合
                    case ConfDlg.OverwriteConfirmResult.NOT_OVERWRITE:
                        return false;
                    // 全て上書きする場合
                    case ConfDlg.OverwriteConfirmResult.ALL_OVERWRITE:
                        // Stays set until the next convert() resets it.
                        this.allOverwrite = true;
                        return true;
                    // キャンセルの場合
                    case ConfDlg.OverwriteConfirmResult.CANCEL:
                        // Skips this file and marks the run cancelled; the loop stops after the
                        // current file.
                        this.canceled = true;
                        return false;
                }
                // Any result not handled above counts as "do not overwrite".
                return false;
            }
            return true;
        }
        /// <summary>
        /// エラーをログに書き込む。
        /// </summary>
        /// <param name="message">メッセージ</param>
        private void writeLog(object message)
        {
            // The log window is created on the first error only; convert() uses a non-null logForm
            // to decide whether to show it.
            if (logForm == null)
            {
                logForm = new LogForm();
            }
            logForm.addLog(message);
            // Each message also goes to the console.
            Console.Out.WriteLine(message);
        }
        /// <summary>
        /// フォームロード。
        /// </summary>
        private void MainForm_Load(object sender, System.EventArgs e)
        {
            init();
        }
        /// <summary>
        /// フォームクローシング。
        /// </summary>
        private void MainForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Saves the current control values, including ones never used in a run; a failed ini
            // write shows a message but does not stop the form from closing.
            applySetting();
            try
            {
                Setting.writeIniFile();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Setting.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// 初期化。
        /// </summary>
        private void init()
        {
            // Setting must be read before the controls are filled from it.
            Setting.readIniFile();
            txtOutputFolder.Text = Setting.outputFolderPath;
            chkDitectSubFolder.Checked = Setting.detectSubFolder;
            txtHeight.Text = Setting.height;
            txtWidth.Text = Setting.width;
            // The three checks are independent; if the stored resize strategy matches none of
            // them, the designer default "do not resize" stays selected.
            if (Setting.resize is ResizeNon)
            {
                rdoNotResize.Checked = true;
            }
            if (Setting.resize is ResizeDirect)
            {
                rdoResizeDirect.Checked = true;
            }
            if (Setting.resize is ResizeRate)
            {
                rdoResizeRate.Checked = true;
            }
            // If the value stays false, no CheckedChanged is raised, so the handler is called
            // directly below to keep the folder box's enabled state in line.
            rdoOutFolderDirect.Checked = Setting.specifyOutputFolder;
            rdoOutFolderDirect_CheckedChanged(null, null);
        }

        /// <summary>
        /// 画像ドラッグ元設定。
        /// </summary>
        private void ImageConvert_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Drops are ignored while a run is pending or in progress; the flag is cleared only
            // after convertDelay_Tick finishes the run.
            if (this.converting)
            {
                return;
            }
            this.converting = true;
            // Each drop replaces the input list, so only the items of the latest drop are
            // converted.
            Setting.inputFolderPath.Clear();
            foreach (String folder in ((String[])(e.Data.GetData(DataFormats.FileDrop, false))))
            {
                Console.WriteLine(folder);
                Setting.inputFolderPath.Add(folder);
            }
            // The conversion starts about 100 ms later on the timer, after this handler has
            // returned to the drag operation.
            convertDelay.Enabled = true;
            convertDelay.Interval = 100;
        }
        /// <summary>
        /// True from an accepted drop until the timer-started run returns.
        /// </summary>
        private bool converting = false;
        /// <summary>
        /// 画像ドラッグ元設定。
        /// </summary>
        private void ImageConvert_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Only file drops are accepted; anything else shows the no-drop cursor.
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                e.Effect = DragDropEffects.Copy;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }
        /// <summary>
        /// 出力フォルダ設定ボタンクリック。
        /// </summary>
        private void btnOutputFolder_Click(object sender, System.EventArgs e)
        {
            Microsoft.Samples.WinForms.Extras.FolderBrowser folderBrowser = new Microsoft.Samples.WinForms.Extras.FolderBrowser();
            folderBrowser.Description = "出力フォルダを選択してください。";
            folderBrowser.SelectFiles = false;
            if (folderBrowser.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // Choosing a folder also switches output to direct mode, which enables the text
                // box through its CheckedChanged handler.
                rdoOutFolderDirect.Checked = true;
                this.txtOutputFolder.Text = folderBrowser.DirectoryPath;
            }
        }
        /// <summary>
        /// 出力フォルダを直接指定する選択が変更された場合。
        /// </summary>
        private void rdoOutFolderDirect_CheckedChanged(object sender, System.EventArgs e)
        {
            // The folder box is editable only in direct mode; in "same as input" mode its text is
            // still saved but not checked.
            if (rdoOutFolderDirect.Checked)
            {
                txtOutputFolder.Enabled = true;
            }
            else
            {
                txtOutputFolder.Enabled = false;
            }
        }
        /// <summary>
        /// バージョンメニュークリック。
        /// </summary>
        private void menuVersion_Click(object sender, System.EventArgs e)
        {
            Form versionDlg = new Version();
            versionDlg.ShowDialog();
        }
        /// <summary>
        /// ヘルプメニュークリック。
        /// </summary>
        private void menuHelpDlg_Click(object sender, System.EventArgs e)
        {
            System.Diagnostics.Process helpProcess = new Process();
            // A relative name, resolved against the current working directory and opened with the
            // program associated with .txt.
            helpProcess.StartInfo.FileName = "Readme.txt";
            helpProcess.Start();
        }
        /// <summary>
        /// 変換のディレイ。
        /// </summary>
        private void convertDelay_Tick(object sender, System.EventArgs e)
        {
            // Disabled first so the timer fires only once; convert pumps messages with DoEvents,
            // so a still-enabled timer would tick again during the run.
            convertDelay.Enabled = false;
            this.convert();
            // Reached after both success and error, because convert() catches its own exceptions,
            // so new drops are accepted again.
            this.converting = false;
        }
        /// <summary>
        /// イメージ領域。
        /// </summary>
        private void ImageConvert_Click(object sender, System.EventArgs e)
        {
        }
        /// <summary>
        /// 画面が閉じられた場合。
        /// </summary>
        private void MainForm_Closed(object sender, System.EventArgs e)
        {
            // Closing the window sets the cancel flag, so a run still looping stops after its
            // current file.
            this.canceled = true;
        }
    }
}
