/*
 * Tests size computation by the resize settings, reading of a damaged settings file, and output
 * names built from a pattern. They assign static Setting fields, so values set here stay for later
 * tests.
 */
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using Xunit;

namespace Resizer.Tests
{
	public class SettingTests
	{
		/// <summary>
		/// Builds the two entries the resize settings read, height first, as strings so blank and
		/// non-numeric input can be tested.
		/// </summary>
		static Hashtable fields(string height, string width)
		{
			return new Hashtable { { "setting.resize.height", height }, { "setting.resize.width", width } };
		}

		[Fact]
		public void AnEmptyFieldTakesTheRatioOfTheOther()
		{
			Size source = new Size(400, 200);
			Assert.Equal(source, new ResizeNon().getSize(source));
			Assert.Equal(source, new ResizeDirect(fields("", "")).getSize(source));
			// Height 50 with a blank width keeps the 2:1 source ratio, giving width 100.
			Assert.Equal(new Size(100, 50), new ResizeDirect(fields("50", "")).getSize(source));
			Assert.Equal(new Size(20, 10), new ResizeDirect(fields("10", "20")).getSize(source));
			// Rate values are percent: width 25 of 400 gives 100, and the blank height takes the
			// same rate, 50 of 200.
			Assert.Equal(new Size(100, 50), new ResizeRate(fields("", "25")).getSize(source));
			Assert.Equal(new Size(100, 20), new ResizeRate(fields("10", "25")).getSize(source));
			ResizeSetting notANumber = new ResizeDirect(fields("abc", ""));
			Assert.Throws<FormatException>(() => notANumber.getSize(source));
		}

		[Fact]
		public void ASettingsFileWithABlankLineOrCutShortIsStillRead()
		{
			// The blank line and the cut-off last key must not stop reading, so the keys before
			// them still load.
			File.WriteAllText(Setting.getIniFile(), "setting.algorithm=Bilinear\n\nsetting.detectSubFolder=False\nsetting.filePattern=%f_%n.%E\nsetting.outp");
			Setting.readIniFile();
			File.Delete(Setting.getIniFile());

			Assert.Equal(System.Drawing.Drawing2D.InterpolationMode.Bilinear, Setting.algorithm);
			Assert.False(Setting.detectSubFolder);
			Assert.Equal("%f_%n.%E", Setting.filePattern);
			Assert.True(Setting.execlusiveTargetCopy);
			Assert.Equal(75, Setting.jpgSetting.quality);
			Assert.Equal("", Setting.inputFilePattern);
			Assert.False(Setting.specifyOutputFolder);
		}

		[Fact]
		public void OutputNameFollowsThePattern()
		{
			string root = Path.Combine(Path.GetTempPath(), "root"), output = Path.Combine(Path.GetTempPath(), "out");
			InputFileInfo input = new InputFileInfo(Path.Combine(root, "in", "sub", "b.JPG"), root);
			Setting.filePattern = @"%s\%f_%n.%E";
			Setting.outputFolderPath = output;
			Setting.specifyOutputFolder = true;
			Setting.outputFileType = Setting.OutputFileType.Png;
			// %s keeps the in\sub path below root, %n takes the number passed, and %E the
			// extension of the chosen output type.
			Assert.Equal(Path.Combine(output, "in", "sub", "b_7.png"), Setting.getOutputFileName(input, null, 7));

			Setting.specifyOutputFolder = false;
			Setting.outputFileType = Setting.OutputFileType.Original;
			Assert.Equal(Path.Combine(root, "in", "sub", "b_8.JPG"), Setting.getOutputFileName(input, null, 8));
		}
	}
}
