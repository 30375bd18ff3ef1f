/*
 * Holds the program's settings in static fields shared by all callers, loads them from a
 * Resizer.ini file next to the program, saves them back, and turns them into the objects a
 * conversion uses. Until readIniFile runs, most fields keep their type defaults, because
 * readIniFile is what assigns them, either from the file or from fixed defaults. writeIniFile
 * saves the settings as key=value lines that readIniFile parses back. During a conversion,
 * convertTarget filters input names, getImageDrawer picks the writer for the output format, and
 * getOutputFileName builds the target path.
 */
#region Imports

using System;
using System.IO;
using System.Collections;
using System.Drawing.Drawing2D;
using System.Text.RegularExpressions;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;

#endregion

namespace Resizer
{
	/// <summary>
	/// 設定クラス
	/// </summary>
	public class Setting
	{
		#region メンバ変数

		/// <summary>
		/// リサイズ用
		/// </summary>
		public static ResizeSetting resize;
		/// <summary>
		/// ファイル名の変換式
		/// </summary>
		public static string filePattern;
		/// <summary>
		/// フォルダ構成を反映するか
		/// </summary>
		public static bool detectSubFolder;
		/// <summary>
		/// 専用出力先フォルダのパス
		/// </summary>
		public static string outputFolderPath;
		/// <summary>
		/// 入力対象の絞込みパターン
		/// </summary>
		public static string inputFilePattern;
		/// <summary>
		/// 本体のコピーを排他するか
		/// </summary>
		public static bool execlusiveTargetCopy;

		/// <summary>
		/// 出力ファイル形式
		/// </summary>
		public enum OutputFileType { Original, Jpeg, Png, Bitmap };
		/// <summary>
		/// 出力ファイル形式
		/// </summary>
		public static OutputFileType outputFileType;

		/// <summary>
		/// リサイズアルゴリズム
		/// </summary>
		public static InterpolationMode algorithm;

		/// <summary>
		/// 基準高さ
		/// </summary>
		public static string height;
		/// <summary>
		/// 基準横幅
		/// </summary>
		public static string width;

		/// <summary>
		/// 専用出力先を指定するか
		/// </summary>
		public static bool specifyOutputFolder;

		/// <summary>
		/// Jpeg設定
		/// </summary>
		public static JpegSetting jpgSetting = new JpegSetting();

        /// <summary>
        /// A static field rather than a constant, so any code can reassign it at run time.
        /// </summary>
        public static string ApplicationName = "Resizer";

        /// <summary>
        /// An untyped list, so each element must be cast when it is read back out; nothing in this
        /// class fills it or reads it.
        /// </summary>
        public static ArrayList inputFolderPath = new ArrayList();
        
		#endregion

		/// <summary>
		/// 補間モード名称の取得
		/// </summary>
		/// <param name="mode">補間モード</param>
		/// <returns>補間モード名称</returns>
		public static string getInterpolationModeName(InterpolationMode mode)
		{
			// Maps each mode to its Japanese display name; any value without a case, including
			// Invalid, gets the default-mode name.
			switch (mode)
			{
				case InterpolationMode.Default:
					return "既定の補間モード";
				case InterpolationMode.Low:
					return "低品質補間";
				case InterpolationMode.High:
					return "高品質補間";
				case InterpolationMode.NearestNeighbor:
					return "最近傍補間";
				case InterpolationMode.Bilinear:
					return "双一次補間";
				case InterpolationMode.Bicubic:
					return "双三次補間";
				case InterpolationMode.HighQualityBilinear:
					return "高品質双一次補間";
				case InterpolationMode.HighQualityBicubic:
					return "高品質双三次補間";
				default:
					return "既定の補間モード";
			}
		} // public static string GetInterpolationModeName(InterpolationMode mode)

		/// <summary>
		/// 補間モードを取得
		/// </summary>
		/// <param name="mode">補間モード名</param>
		/// <returns>補間モード</returns>
		public static InterpolationMode getInterpolationMode(string mode)
		{
			// Accepts both the Japanese display names from getInterpolationModeName and the
			// English enum names that InterpolationMode.ToString produces, which is what
			// writeIniFile stores, so both forms map back to the same mode.
			switch (mode)
			{
				case "既定の補間モード":
				case "Default":
					return InterpolationMode.Default;
				case "低品質補間":
				case "Low":
					return InterpolationMode.Low;
				case "高品質補間":
				case "High":
					return InterpolationMode.High;
				case "最近傍補間":
				case "NearestNeighbor":
					return InterpolationMode.NearestNeighbor;
				case "双一次補間":
				case "Bilinear":
					return InterpolationMode.Bilinear;
				case "双三次補間":
				case "Bicubic":
					return InterpolationMode.Bicubic;
				case "高品質双一次補間":
				case "HighQualityBilinear":
					return InterpolationMode.HighQualityBilinear;
				case "高品質双三次補間":
				case "HighQualityBicubic":
					return InterpolationMode.HighQualityBicubic;
				// An unknown name, or null, gives InterpolationMode.Invalid rather than raising an
				// error.
				default:
					return InterpolationMode.Invalid;
			}
		} // public static InterpolationMode GetInterpolationMode(string mode)

		/// <summary>
		/// 入力ファイルが対象かどうか
		/// </summary>
		/// <param name="filename">拡張子</param>
		/// <returns></returns>
		public static bool convertTarget(string filename)
		{
			// The Regex is rebuilt from inputFilePattern on every call, so a change to the pattern
			// takes effect at once. Only a match anywhere in the name is required, not a match of
			// the whole name.
			Regex regex = new Regex(inputFilePattern);
			return regex.IsMatch(filename);
		} // public static bool convertTarget(string filename)}

		/// <summary>
		/// 出力ファイル名の取得
		/// </summary>
		/// <param name="inputFile"></param>
		/// <param name="bitmap"></param>
		/// <param name="outputCount"></param>
		/// <returns></returns>
		public static string getOutputFileName(InputFileInfo inputFile, Bitmap bitmap, int outputCount)
		{
			// Gathers the settings and this image's details into one parameter object, so that
			// FileNameParser can expand filePattern against them.
			FileNameParserParams conv = new FileNameParserParams();
			conv.inputFolder = inputFile.rootpath;
			// With a dedicated output folder the output goes there; otherwise it goes under the
			// input file's root folder.
			if (specifyOutputFolder)
			{
				conv.outputFolder = outputFolderPath;
			}
			else
			{
				conv.outputFolder = inputFile.rootpath;
			}
			conv.pattern = filePattern;
			conv.orgFileName = inputFile.filepath;
			conv.bitmap = bitmap;
			conv.outputCount = outputCount;
			FileNameParser fileNameParser = new FileNameParser(conv);
			return fileNameParser.getFileName();
		} // public static string getOutputFileName(InputFileInfo inputFile, Bitmap bitmap, int outputCount)

		public static ImageDrawer getImageDrawer(Bitmap src)
		{
			string isOriginalFileType;

			switch (outputFileType)
			{
				// For Original, the format is found by matching the source's raw format GUID
				// against each installed decoder's FormatID and taking that decoder's
				// FormatDescription. If several decoders match, the last one wins. For example, a
				// PNG source matches the decoder described as "PNG" and gets a PngDrawer, while a
				// GIF source matches none of the three names and gets an UnHandlingDrawer.
				case OutputFileType.Original:	
					isOriginalFileType = "unknown";
					ImageCodecInfo[] infos = ImageCodecInfo.GetImageDecoders();
					foreach (ImageCodecInfo info in infos)
					{
						if (info.FormatID == src.RawFormat.Guid)
							isOriginalFileType = info.FormatDescription;
					}
					if (isOriginalFileType == "JPEG") return new JpegDrawer();
					else if(isOriginalFileType == "PNG") return new PngDrawer();
					else if(isOriginalFileType == "BMP") return new BitmapDrawer();
					else return new UnHandlingDrawer();
				// A fixed output type ignores the source format entirely.
				case OutputFileType.Jpeg:
					return new JpegDrawer();
				case OutputFileType.Png:
                    return new PngDrawer();
				case OutputFileType.Bitmap:
                    return new BitmapDrawer();
				default:
					return new UnHandlingDrawer();
			}
		}


        public static string getIniFile()
        {
            // Assembly.Location is the full path of the loaded program file.
            string name = typeof(Setting).Assembly.Location;
            // The settings file path is the program's folder, cut at the last directory separator.
            // For example "C:\Tools\Resizer.exe" gives "C:\Tools\Resizer.ini".
            return name.Substring(0,name.LastIndexOf(Path.DirectorySeparatorChar)) + Path.DirectorySeparatorChar + "Resizer.ini";
        }

		/// <summary>
		/// 設定ファイルの書き出し
		/// </summary>
		public static void writeIniFile()
		{
			FileStream fs = null;
			StreamWriter sw = null;
			
			try
			{
				// The old file is deleted first because FileMode.CreateNew fails when the file
				// already exists. File.Delete does not raise an error when there is nothing to
				// delete.
				File.Delete(getIniFile());
				
				fs = new FileStream(getIniFile(), FileMode.CreateNew, FileAccess.Write);
				sw = new StreamWriter(fs);

				// Enum and bool values are written with ToString, such as "HighQualityBicubic" or
				// "True", which is the form readIniFile parses back with getInterpolationMode and
				// bool.Parse.
				sw.WriteLine("setting.algorithm=" + algorithm.ToString());
				sw.WriteLine("setting.detectSubFolder=" + detectSubFolder.ToString());
				sw.WriteLine("setting.filePattern=" + filePattern);
				sw.WriteLine("setting.outputFolderPath=" + outputFolderPath);
				sw.WriteLine("setting.execlusiveTargetCopy=" + execlusiveTargetCopy.ToString());
				sw.WriteLine("setting.jpeg.quality=" + jpgSetting.quality);
				sw.WriteLine("setting.inputFilePattern=" + inputFilePattern);
				sw.WriteLine("setting.outputFileType=" + outputFileType.ToString());
				sw.WriteLine("setting.resize.height=" + height);
				sw.WriteLine("setting.resize.width=" + width);
				sw.WriteLine("setting.specify.outputFilePath=" + specifyOutputFolder);
				// The resize object appends its own lines to the same writer before the writer is
				// closed.
				resize.writeIniFile(sw);
			}
			catch (Exception e)
			{
				// A failure is reported on the console and handed on to the caller.
				System.Console.WriteLine(e.Message);
				throw;
			}
			finally
			{
				// The writer is closed before the stream it wraps, so buffered text is flushed to
				// the file first.
				if (sw != null) sw.Close();
				if (fs != null) fs.Close();
			}
		} // public void writeIniFile()

		/// <summary>
		/// 設定ファイルの読出し
		/// </summary>
		public static void readIniFile()
		{
			// Without a file, the else branch sets the same defaults that stand in for missing
			// keys here. The one difference is outputFolderPath, which becomes empty there but
			// stays null here when its key is absent.
			if (File.Exists(getIniFile()))
			{
				Hashtable hash = new Hashtable();

				FileStream fs = null;
				StreamReader sr = null;

				try
				{
					fs = new FileStream(getIniFile(), FileMode.Open, FileAccess.Read);
					sr = new StreamReader(fs);

					String line = null;
					while ((line = sr.ReadLine()) != null)
					{
						// A blank line or a line without '=' holds no setting and is passed over.
						if (line.IndexOf("=") < 0) continue;
						// The line is split at the first '=' only, so a value may itself contain
						// '='. For example, "a=b=c" gives key "a" and value "b=c".
						string key = line.Substring(0, line.IndexOf("="));
						string value = line.Substring(line.IndexOf("=") + 1);

						// When a key appears more than once, the earlier entry is removed first,
						// so the last occurrence in the file wins.
						if (hash.Contains(key))
						{
							hash.Remove(key);
						}
						hash.Add(key, value);
					}
				}
				catch (Exception e)
				{
					// A read error is only printed. Parsing then goes on with whatever lines were
					// read before the error.
					System.Console.WriteLine(e.Message);
				}
				finally
				{
					if (sr != null) sr.Close();
					if (fs != null) fs.Close();
				}

				// The stored algorithm name is mapped back through getInterpolationMode. A key that a
				// file cut short lacks takes the default used when there is no file.
				algorithm = getInterpolationMode((string)hash["setting.algorithm"] ?? "HighQualityBicubic");
				detectSubFolder = bool.Parse((string)hash["setting.detectSubFolder"] ?? "True");
				filePattern = (string)hash["setting.filePattern"] ?? "%s\\%f.%E";
				outputFolderPath = (string)hash["setting.outputFolderPath"];
				execlusiveTargetCopy = bool.Parse((string)hash["setting.execlusiveTargetCopy"] ?? "True");
				// bool.Parse and int.Parse raise an error on a value they cannot parse, such as
				// "yes" for a bool or "high" for the quality.
				jpgSetting.quality = int.Parse((string)hash["setting.jpeg.quality"] ?? "75");
				inputFilePattern = (string)hash["setting.inputFilePattern"] ?? "";
				height = (string)hash["setting.resize.height"];
				width = (string)hash["setting.resize.width"];
				specifyOutputFolder = bool.Parse((string)hash["setting.specify.outputFilePath"] ?? "False");

				// The resize kind is chosen by its stored type name, and the rate and direct kinds
				// read their own keys from the same table. Any other value leaves resize as it
				// was.
				switch ((string)hash["setting.resize.type"])
				{
					case "rate":
						resize = new ResizeRate(hash); break;
					case "direct":
						resize = new ResizeDirect(hash); break;
					case "non":
						resize = new ResizeNon(); break;
				}

				// The names match OutputFileType.ToString as saved by writeIniFile. Any other
				// value leaves outputFileType unchanged.
				switch ((string)hash["setting.outputFileType"])
				{
					case "Original":
						outputFileType = OutputFileType.Original; break;
                    case "Jpeg":
                        outputFileType = OutputFileType.Jpeg; break;
                    case "Png":
                        outputFileType = OutputFileType.Png; break;
                    case "Bitmap":
                        outputFileType = OutputFileType.Bitmap; break;
				}
				
			}
			else
			{
				algorithm = InterpolationMode.HighQualityBicubic;
				detectSubFolder = true;
				filePattern = "%s\\%f.%E";
				outputFolderPath = "";
				execlusiveTargetCopy = true;
				jpgSetting.quality = 75;
				inputFilePattern = "";
				height = "";
				width = "";
				specifyOutputFolder = false;
				resize = new ResizeNon();
				outputFileType = OutputFileType.Original;
			}
		} // public static void readIniFile()

	} // public class Setting
} // namespace Resizer
