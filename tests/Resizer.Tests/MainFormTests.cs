/*
 * Runs MainForm end to end in a temp folder. Tests set controls through private fields fetched by
 * reflection and call private event handlers by name. A 1 ms WinForms timer answers every window
 * the run opens by reading its fields and clicking its buttons. Setting holds static values and
 * the ini file is shared, so setup and Dispose delete that file and the assembly turns off
 * parallel tests.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Resizer.Tests
{
	/// <summary>
	/// Drives MainForm as a user does: the window is shown, its controls are set, paths are dropped
	/// on the drop area, and the modal windows are answered from a WinForms timer.
	/// </summary>
	public class MainFormTests : IDisposable
	{
		readonly string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
		readonly MainForm form;
		/// <summary>
		/// Ticks only run while a message loop pumps, as in ShowDialog or the DoEvents loop in
		/// drop, and the short interval answers each window almost at once.
		/// </summary>
		readonly Timer closer = new Timer { Interval = 1 };
		/// <summary>
		/// messages gathers message-box texts, asked gathers the paths ConfDlg asked about, and log
		/// gathers the lines LogForm showed.
		/// </summary>
		readonly List<string> messages = new List<string>(), asked = new List<string>(), log = new List<string>();
		/// <summary>The ConfDlg button that answers for an output path.</summary>
		Func<string, string> answer = path => "btnOverwrite";
		/// <summary>Runs on every other window: the progress window, Options, Version, the folder browser.</summary>
		Action<Form> onWindow = window => { if (!(window is ConvertProgress)) window.Close(); };

		public MainFormTests()
		{
			// Deleted so each MainForm starts from default settings rather than ones an earlier
			// test saved on exit.
			File.Delete(Setting.getIniFile());
			Directory.CreateDirectory(dir);
			form = new MainForm();
			form.Show();
			closer.Tick += answerWindows;
			closer.Start();
		}

		public void Dispose()
		{
			closer.Stop();
			form.Dispose();
			File.Delete(Setting.getIniFile());
			Directory.Delete(dir, true);
		}

		static T field<T>(object owner, string name)
		{
			// Reads a private instance field; a misspelt name makes GetField return null and this
			// line throw NullReferenceException.
			return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
		}

		void call(string handler, EventArgs e)
		{
			// Handlers receive a null sender, and any exception they throw reaches the test
			// wrapped in TargetInvocationException.
			typeof(MainForm).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, e });
		}

		void answerWindows(object sender, EventArgs e)
		{
			// OpenForms is copied first because closing a window changes that collection during
			// the loop.
			foreach (Form window in new ArrayList(Application.OpenForms))
			{
				// Hidden forms are skipped, so a form that has been created but not yet shown is
				// handled on a later tick.
				if (window is MainForm || !window.Visible) continue;
				if (window is ConfDlg)
				{
					string path = field<TextBox>(window, "txtOutputFile").Text;
					asked.Add(path);
					// The clicked button's handler stores its choice and closes the dialog, which
					// lets the run go on.
					field<Button>(window, answer(path)).PerformClick();
				}
				else if (window is LogForm)
				{
					// Lines are copied before Close, because the list box is not read again once
					// the window is gone.
					foreach (object line in field<ListBox>(window, "lstLog").Items) log.Add(line.ToString());
					window.Close();
				}
				else if (window.GetType().Name == "MessageBoxForm")
				{
					// The message box here is itself a Form, so it is matched by type name and its
					// text is read from a private field.
					messages.Add(field<string>(window, "msgbox_text"));
					window.Close();
				}
				else onWindow(window);
			}
		}

		/// <summary>Drops the paths on the drop area and waits until the run has ended.</summary>
		void drop(params string[] paths)
		{
			// The paths travel as a FileDrop DataObject, as in a real drop; the loop that follows
			// pumps messages so timer answers keep arriving until converting turns false.
			call("ImageConvert_DragDrop", new DragEventArgs(new DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));
			while (field<bool>(form, "converting")) Application.DoEvents();
		}

		string image(string name, int width, int height, ImageFormat format)
		{
			string path = Path.Combine(dir, name);
			Directory.CreateDirectory(Path.GetDirectoryName(path));
			// A blank bitmap is enough, since the tests check only sizes, formats and whether a
			// file was replaced.
			using (Bitmap bitmap = new Bitmap(width, height)) bitmap.Save(path, format);
			return path;
		}

		static Size sizeOf(string path, ImageFormat format)
		{
			using (Image written = Image.FromFile(path))
			{
				// Checks the encoded format rather than the extension, so a.jpg must really hold
				// JPEG data.
				Assert.Equal(format.Guid, written.RawFormat.Guid);
				return written.Size;
			}
		}

		void outputTo(string folder)
		{
			// Picks an explicit output folder; the dropped folder's name is recreated beneath it,
			// as the out/in paths in the tests show.
			field<RadioButton>(form, "rdoOutFolderDirect").Checked = true;
			field<TextBox>(form, "txtOutputFolder").Text = folder;
		}

		void resize(string mode, string height, string width)
		{
			// mode names a resize radio button field such as rdoResizeDirect or rdoResizeRate.
			field<RadioButton>(form, mode).Checked = true;
			field<TextBox>(form, "txtHeight").Text = height;
			field<TextBox>(form, "txtWidth").Text = width;
		}

		[Fact]
		public void DroppedFolderGoesToTheChosenFolderWithItsSubFolders()
		{
			string input = Path.Combine(dir, "in"), output = Path.Combine(dir, "out", "in");
			image("in/a.png", 400, 200, ImageFormat.Png);
			image("in/sub/b.jpg", 300, 600, ImageFormat.Jpeg);
			string filtered = image("in/c.bmp", 40, 20, ImageFormat.Bmp);
			File.WriteAllText(Path.Combine(input, "notes.txt"), "memo");
			// Width 100 only: a.png (400x200) gets 100/400 = 0.25, giving 100x50, and b.jpg
			// (300x600) gets 100/300, giving 100x200.
			resize("rdoResizeDirect", "", "100");
			outputTo(Path.Combine(dir, "out"));
			Setting.outputFileType = Setting.OutputFileType.Jpeg;
			// c.bmp and notes.txt fail this pattern, so they are copied unchanged instead of
			// converted.
			Setting.inputFilePattern = @"\.(png|jpg)$";

			drop(input);

			// The extension becomes jpg because %E follows the Jpeg output type.
			Assert.Equal(new Size(100, 50), sizeOf(Path.Combine(output, "a.jpg"), ImageFormat.Jpeg));
			Assert.Equal(new Size(100, 200), sizeOf(Path.Combine(output, "sub", "b.jpg"), ImageFormat.Jpeg));
			Assert.Equal(File.ReadAllBytes(filtered), File.ReadAllBytes(Path.Combine(output, "c.bmp")));
			Assert.Equal("memo", File.ReadAllText(Path.Combine(output, "notes.txt")));
			Assert.Equal(new[] { "変換が完了しました。" }, messages);
			Assert.Empty(log);
		}

		[Fact]
		public void RateModeWritesBesideTheInputAndLogsAFormatItCannotWrite()
		{
			string input = Path.Combine(dir, "in");
			image("in/a.png", 400, 200, ImageFormat.Png);
			// The GIF is picked up but has no writer for Original output, so its path and the
			// NotSupportedException message are logged and no file is written.
			string gif = image("in/c.gif", 40, 20, ImageFormat.Gif);
			image("in/sub/d.png", 40, 20, ImageFormat.Png);
			// Rate 50 on height only halves both sides: 400x200 becomes 200x100.
			resize("rdoResizeRate", "50", "");
			// With subfolders off, sub/d.png is never read, so no sub/small folder appears.
			field<CheckBox>(form, "chkDitectSubFolder").Checked = false;
			// With no output folder chosen, %s resolves to the input folder, so outputs land in a
			// small folder beside the inputs.
			Setting.filePattern = @"%s\small\%f.%E";

			drop(input);

			Assert.Equal(new Size(200, 100), sizeOf(Path.Combine(input, "small", "a.png"), ImageFormat.Png));
			Assert.False(File.Exists(Path.Combine(input, "small", "c.gif")));
			Assert.False(Directory.Exists(Path.Combine(input, "sub", "small")));
			Assert.Equal(new[] { gif + " : 対応していない画像形式です。" }, log);
		}

		[Fact]
		public void ACopyOntoItselfKeepsTheFileAndACopyThatFailsIsLogged()
		{
			string input = Path.Combine(dir, "in"), notes = Path.Combine(input, "notes.txt");
			Directory.CreateDirectory(input);
			File.WriteAllText(notes, "memo");

			// Without an output folder the copy target is the file itself, and its contents must
			// survive.
			drop(input);
			Assert.Equal("memo", File.ReadAllText(notes));
			Assert.Equal(new[] { "変換が完了しました。" }, messages);

			outputTo(Path.Combine(dir, "out"));
			Directory.CreateDirectory(Path.Combine(dir, "out"));
			// A plain file where the output folder belongs makes the copy fail; the run still ends
			// normally and logs that one path.
			File.WriteAllText(Path.Combine(dir, "out", "in"), "a file where the output folder goes");
			messages.Clear();
			drop(input);
			Assert.Equal(new[] { "変換が完了しました。" }, messages);
			Assert.StartsWith(notes + " : ", Assert.Single(log));
		}

		[Fact]
		public void OverwriteQuestionIsAnsweredPerFileForAllOrByCancel()
		{
			string input = Path.Combine(dir, "in"), output = Path.Combine(dir, "out", "in");
			image("in/p.png", 40, 20, ImageFormat.Png);
			image("in/q.png", 40, 20, ImageFormat.Png);
			outputTo(Path.Combine(dir, "out"));
			string p = Path.Combine(output, "p.png"), q = Path.Combine(output, "q.png");
			// The inputs are PNG data, so any file whose text is no longer "old" has been
			// replaced.
			Func<string, bool> replaced = path => File.ReadAllText(path) != "old";
			Action existing = () =>
			{
				Directory.CreateDirectory(output);
				File.WriteAllText(p, "old");
				File.WriteAllText(q, "old");
				asked.Clear();
				messages.Clear();
			};

			existing();
			answer = path => path == p ? "btnNotOverwrite" : "btnOverwrite";
			drop(input);
			Assert.Equal(2, asked.Count);
			Assert.False(replaced(p));
			Assert.True(replaced(q));

			existing();
			answer = path => "btnAllOverwrite";
			drop(input);
			// All-overwrite answers for the rest of the run, so only the first path is asked
			// about.
			Assert.Single(asked);
			Assert.True(replaced(p) && replaced(q));

			existing();
			answer = path => "btnCancel";
			drop(input);
			// Cancel at the first question ends the run, so neither file is written and the cancel
			// message is shown.
			Assert.Single(asked);
			Assert.False(replaced(p) || replaced(q));
			Assert.Equal(new[] { "キャンセルされました。" }, messages);
		}

		[Fact]
		public void CancelInTheProgressWindowStopsAfterTheCurrentFile()
		{
			image("in/p.png", 40, 20, ImageFormat.Png);
			image("in/q.png", 40, 20, ImageFormat.Png);
			outputTo(Path.Combine(dir, "out"));
			// The progress window's Cancel is clicked as soon as it is visible, and the run is
			// expected to finish only the file it is on.
			onWindow = window => field<Button>(window, "btnCancel").PerformClick();

			drop(Path.Combine(dir, "in"));

			Assert.Single(Directory.GetFiles(Path.Combine(dir, "out", "in")));
			Assert.Equal(new[] { "キャンセルされました。" }, messages);
		}

		[Fact]
		public void SettingsWrittenOnExitAreShownAtTheNextStart()
		{
			// These are the defaults, since setup deleted the ini file.
			Assert.True(field<RadioButton>(form, "rdoNotResize").Checked);
			Assert.Equal("", field<TextBox>(form, "txtHeight").Text);
			Assert.False(field<TextBox>(form, "txtOutputFolder").Enabled);
			resize("rdoResizeDirect", "480", "");
			outputTo("/x/y");
			field<CheckBox>(form, "chkDitectSubFolder").Checked = false;
			Setting.filePattern = @"%s\%f_%n.%E";
			Setting.inputFilePattern = "a=b";
			Setting.execlusiveTargetCopy = false;
			Setting.outputFileType = Setting.OutputFileType.Png;
			Setting.algorithm = System.Drawing.Drawing2D.InterpolationMode.Bilinear;
			Setting.jpgSetting.quality = 40;

			// The exit handler saves the form and Setting values to the ini file.
			call("menuExit_Click", EventArgs.Empty);
			// The statics are cleared so the checks below pass only if the next MainForm reloads
			// them from the file.
			Setting.filePattern = Setting.inputFilePattern = null;
			Setting.outputFileType = Setting.OutputFileType.Original;

			using (MainForm next = new MainForm())
			{
				next.Show();
				Assert.True(field<RadioButton>(next, "rdoResizeDirect").Checked);
				Assert.Equal("480", field<TextBox>(next, "txtHeight").Text);
				Assert.Equal("", field<TextBox>(next, "txtWidth").Text);
				Assert.False(field<CheckBox>(next, "chkDitectSubFolder").Checked);
				Assert.True(field<TextBox>(next, "txtOutputFolder").Enabled);
				Assert.Equal("/x/y", field<TextBox>(next, "txtOutputFolder").Text);
			}
			Assert.Equal(@"%s\%f_%n.%E", Setting.filePattern);
			Assert.Equal("a=b", Setting.inputFilePattern);
			Assert.False(Setting.execlusiveTargetCopy);
			Assert.Equal(Setting.OutputFileType.Png, Setting.outputFileType);
			Assert.Equal(System.Drawing.Drawing2D.InterpolationMode.Bilinear, Setting.algorithm);
			Assert.Equal(40, Setting.jpgSetting.quality);
		}

		[Fact]
		public void OptionsStoreOnOkAndNothingOnCancel()
		{
			string shown = null;
			string button = "btnCancel";
			onWindow = window =>
			{
				shown = field<TextBox>(window, "txtFilePattern").Text;
				field<TextBox>(window, "txtFilePattern").Text = @"%s\%f_x.%E";
				field<ComboBox>(window, "cmbOutputFileType").SelectedItem = Setting.OutputFileType.Bitmap;
				// The NearestNeighbor display name, as the check after OK confirms.
				field<ComboBox>(window, "cmbAlgorithm").SelectedItem = "最近傍補間";
				field<NumericUpDown>(window, "numJpegQuality").Value = 90;
				field<Button>(window, button).PerformClick();
			};

			call("menuOptionDlg_Click", EventArgs.Empty);
			// The default pattern is shown, and after Cancel it stays unchanged.
			Assert.Equal(@"%s\%f.%E", shown);
			Assert.Equal(@"%s\%f.%E", Setting.filePattern);
			Assert.Equal(Setting.OutputFileType.Original, Setting.outputFileType);

			button = "btnOK";
			call("menuOptionDlg_Click", EventArgs.Empty);
			Assert.Equal(@"%s\%f_x.%E", Setting.filePattern);
			Assert.Equal(Setting.OutputFileType.Bitmap, Setting.outputFileType);
			Assert.Equal(System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor, Setting.algorithm);
			Assert.Equal(90, Setting.jpgSetting.quality);
		}

		[Fact]
		public void VersionWindowAndFolderBrowserOpen()
		{
			List<string> opened = new List<string>();
			onWindow = window =>
			{
				opened.Add(window.Text);
				foreach (Control control in window.Controls)
				{
					// The folder browser's first tree node is selected before OK; the path check
					// below expects it to end in Desktop.
					if (control is TreeView) ((TreeView)control).SelectedNode = ((TreeView)control).Nodes[0];
					if (control is Button && control.Text == "OK") ((Button)control).PerformClick();
				}
				window.Close();
			};

			call("menuVersion_Click", EventArgs.Empty);
			call("btnOutputFolder_Click", EventArgs.Empty);

			Assert.Equal(new[] { "Version", "Browse For Folder" }, opened);
			// Choosing a folder also switches output to the explicit folder.
			Assert.True(field<RadioButton>(form, "rdoOutFolderDirect").Checked);
			Assert.EndsWith("Desktop", field<TextBox>(form, "txtOutputFolder").Text);
		}
	}
}
