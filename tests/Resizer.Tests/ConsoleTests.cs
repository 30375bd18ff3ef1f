/*
 * Runs ResizerConsole.exe under mono with a temp folder of four images and one non-image as its
 * working directory. It then checks the size of every file written and that nothing extra
 * appeared. The test also checks that tiny.png is byte-for-byte unchanged and that the output
 * reports the elapsed time.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using Xunit;

namespace Resizer.Tests
{
	public class ConsoleTests
	{
		[Fact]
		public void CopiesAreWrittenByWidthTier()
		{
			string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			Directory.CreateDirectory(Path.Combine(dir, "sub"));
			// Each entry is path:width:height; the jpg entry is saved as JPEG and the rest as PNG.
			foreach (string name in new[] { "sub/big.png:2500:1000", "mid.jpg:1000:500", "small.png:600:300", "tiny.png:400:200" })
			{
				string[] parts = name.Split(':');
				using (Bitmap bitmap = new Bitmap(int.Parse(parts[1]), int.Parse(parts[2])))
					bitmap.Save(Path.Combine(dir, parts[0]), parts[0].EndsWith("jpg") ? ImageFormat.Jpeg : ImageFormat.Png);
			}
			File.WriteAllText(Path.Combine(dir, "sub", "notes.log"), "not an image");
			// The bytes are kept so the test can prove tiny.png was neither resized nor rewritten.
			byte[] tiny = File.ReadAllBytes(Path.Combine(dir, "tiny.png"));
			string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ResizerConsole.exe");
			Process run = Process.Start(new ProcessStartInfo("mono", exe)
			{
				WorkingDirectory = dir, UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true
			});
			// Standard input gets one character and is then closed, so a read from it during the
			// run cannot block.
			run.StandardInput.Write("x");
			run.StandardInput.Close();
			string printed = run.StandardOutput.ReadToEnd();
			run.WaitForExit();

			foreach (string expected in new[] { "sub/big.png:2000:800", "sub/big_0.png:800:320", "sub/big_1.png:500:200",
				"mid_0.jpg:800:400", "mid_1.jpg:500:250", "small_1.png:500:250" })
			{
				string[] parts = expected.Split(':');
				using (Image written = Image.FromFile(Path.Combine(dir, parts[0])))
					Assert.Equal(new Size(int.Parse(parts[1]), int.Parse(parts[2])), written.Size);
			}
			// Five files existed before the run and the listed outputs add five: big.png is
			// replaced in place rather than added, and tiny.png and notes.log get no copies.
			Assert.Equal(5 + 5, Directory.GetFiles(dir, "*", SearchOption.AllDirectories).Length);
			Assert.Equal(tiny, File.ReadAllBytes(Path.Combine(dir, "tiny.png")));
			Assert.Contains("done in", printed);
			Directory.Delete(dir, true);
		}
	}
}
