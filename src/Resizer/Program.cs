using System;
using System.Drawing;
using System.IO;
using System.Diagnostics;

namespace resizer
{
    /// <summary>
    /// Walks every matching image under the working folder and writes smaller copies by width tier:
    /// over 2000 is shrunk in place and gets 800 and 500 copies, over 800 gets both copies, over
    /// 500 gets only the 500 copy, and 500 or less is left alone.
    /// </summary>
    class Program
    {
        /// <summary>
        /// The "*.??g" search only finds extensions of three characters ending in g. The later
        /// Substring and Remove by 4 rely on that, so "nme_ext" is the dot plus those three
        /// letters. The copies ending "_0" and "_1" match the same pattern, so a later run picks
        /// them up as inputs too.
        /// </summary>
        static void Main(string[] args)
        {
            //start timer
            Stopwatch timer = new Stopwatch();
            // Timing starts before the folder search, so the reported time includes the search,
            // loading and all saves.
            timer.Start();

            //get folder listing incl sub directories with relative paths
            string[] files = Directory.GetFiles(".", "*.??g", SearchOption.AllDirectories);

            //new array of bitmaps with name of folder listing
            Bitmap[] bmps = new Bitmap[files.Length];

            //loop through the file listing
            for (int i = 0; i < bmps.Length; i++)
            {
                try
                {
                    //asign bitmap value to array based on file listing (loaded into memory so the file is not locked)
                    bmps[i] = (Bitmap)Image.FromStream(new MemoryStream(File.ReadAllBytes(files[i])));
                }
                catch (ArgumentException)
                {
                    // A matching file that is not an image, such as a .log or .svg file, is skipped.
                    continue;
                }
                // Each bitmap is decoded from a MemoryStream copy of the file bytes, so the file
                // is not held open and Save can overwrite files[i]. The 800 and 500 copies in this
                // branch are scaled from the in-memory bmps[i], not from the 2000-wide file just
                // saved. Width is converted to double first because 2000 / width with an int width
                // would do integer division and give 0 for any width over 2000. Example: 4000x3000
                // gives 2000x1500, 800x600 and 500x375. Convert.ToInt32 rounds to the nearest
                // integer, with halves going to the even value, so 562.5 becomes 562. The branch
                // bounds are exclusive on the low side, so a width of exactly 800 only gets the
                // 500 copy and exactly 500 gets nothing.
                if (bmps[i].Width > 2000)
                {
                    //convert widht to double
                    double width = Convert.ToDouble(bmps[i].Width);
                    //convert height to double
                    double height = Convert.ToDouble(bmps[i].Height);
                    //operation for resize to width 2000 needs to be double for calculation
                    double scaled_height = 2000 / width * height;
                    //convert calulations back to int
                    int resize_height = Convert.ToInt32(scaled_height);
                    //new bitmap based on values defined
                    Bitmap newBMP_0 = new Bitmap(bmps[i], 2000, resize_height);
                    //save bitmap with original name format and path
                    newBMP_0.Save(files[i],bmps[i].RawFormat);
                    //console writeline for comparison
                    Console.WriteLine("original =\t"+bmps[i].Width.ToString()+"x"+bmps[i].Height.ToString()+"\nresized  =\t"+newBMP_0.Width.ToString()+"x"+newBMP_0.Height.ToString());
                    newBMP_0.Dispose();

                    //operation for resize to width 800 needs to be double for calculation
                    double scaled_height_0 = 800 / width * height;
                    //convert calculations back to int
                    int resize_height_0 = Convert.ToInt32(scaled_height_0);
                    
                    //store file name in string for manipulation
                    string new_nme_0 = files[i];
                    //keep last 4 letters (extension) from string
                    string nme_ext_0 = new_nme_0.Substring(new_nme_0.Length - 4);
                    //remove last 4 letters from string
                    new_nme_0 = new_nme_0.Remove(new_nme_0.Length - 4);
                    //new bitmap based on values defined
                    Bitmap newBMP_0_0 = new Bitmap(bmps[i], 800, resize_height_0);
                    //save bitmap with manipulated file name 
                    newBMP_0_0.Save(new_nme_0+"_0"+nme_ext_0, bmps[i].RawFormat);
                    //console writeline for comparison
                    Console.WriteLine("original =\t" + bmps[i].Width.ToString() + "x" + bmps[i].Height.ToString() + "\nresized  =\t" + newBMP_0_0.Width.ToString() + "x" + newBMP_0_0.Height.ToString());
                    newBMP_0_0.Dispose();

                    //operation for resize to width 500 needs to be double for calculation
                    double scaled_height_1 = 500 / width * height;
                    //convert calculations back to int
                    int resize_height_1 = Convert.ToInt32(scaled_height_1);
                    //new bitmap based on values defined
                    Bitmap newBMP_0_1 = new Bitmap(bmps[i], 500, resize_height_1);
                    //save bitmap with manipulated file name
                    newBMP_0_1.Save(new_nme_0 + "_1" + nme_ext_0, bmps[i].RawFormat);
                    //console writeline for comparison
                    Console.WriteLine("original =\t" + bmps[i].Width.ToString() + "x" + bmps[i].Height.ToString() + "\nresized =\t" + newBMP_0_1.Width.ToString() + "x" + newBMP_0_1.Height.ToString());
                    newBMP_0_1.Dispose();
                }  
                else if (bmps[i].Width <=2000 && bmps[i].Width > 800)
                {
                    //convert widht to double
                    double width = Convert.ToDouble(bmps[i].Width);
                    //convert height to double
                    double height = Convert.ToDouble(bmps[i].Height);
                    //operation for resize to width 800 needs to be double for calculation
                    double scaled_height_0 = 800 / width * height;
                    //convert calculations back to int
                    int resize_height_0 = Convert.ToInt32(scaled_height_0);

                    //store file name in string for manipulation
                    string new_nme_0 = files[i];
                    //keep last 4 letters (extension) from string
                    string nme_ext_0 = new_nme_0.Substring(new_nme_0.Length - 4);
                    //remove last 4 letters from string
                    new_nme_0 = new_nme_0.Remove(new_nme_0.Length - 4);
                    //new bitmap based on values defined
                    Bitmap newBMP_0_0 = new Bitmap(bmps[i], 800, resize_height_0);
                    //save bitmap with manipulated file name 
                    newBMP_0_0.Save(new_nme_0 + "_0" + nme_ext_0, bmps[i].RawFormat);
                    //console writeline for comparison
                    Console.WriteLine("original =\t" + bmps[i].Width.ToString() + "x" + bmps[i].Height.ToString() + "\nresized  =\t" + newBMP_0_0.Width.ToString() + "x" + newBMP_0_0.Height.ToString());
                    newBMP_0_0.Dispose();

                    //operation for resize to width 500 needs to be double for calculation
                    double scaled_height_1 = 500 / width * height;
                    //convert calculations back to int
                    int resize_height_1 = Convert.ToInt32(scaled_height_1);
                    //new bitmap based on values defined
                    Bitmap newBMP_0_1 = new Bitmap(bmps[i], 500, resize_height_1);
                    //save bitmap with manipulated file name
                    newBMP_0_1.Save(new_nme_0 + "_1" + nme_ext_0, bmps[i].RawFormat);
                    //console writeline for comparison
                    Console.WriteLine("original =\t" + bmps[i].Width.ToString() + "x" + bmps[i].Height.ToString() + "\nresized =\t" + newBMP_0_1.Width.ToString() + "x" + newBMP_0_1.Height.ToString());
                    newBMP_0_1.Dispose();
                }
                else if (bmps[i].Width <= 800 && bmps[i].Width > 500)
                {
                    //convert widht to double
                    double width = Convert.ToDouble(bmps[i].Width);
                    //convert height to double
                    double height = Convert.ToDouble(bmps[i].Height);
                    //operation for resize to width 500 needs to be double for calculation
                    double scaled_height = 500 / width * height;
                    //convert calculations back to int
                    int resize_height = Convert.ToInt32(scaled_height);

                    //store file name in string for manipulation
                    string new_nme = files[i];
                    //keep last 4 letters (extension) from string
                    string nme_ext = new_nme.Substring(new_nme.Length - 4);
                    //remove last 4 letters from string
                    new_nme = new_nme.Remove(new_nme.Length - 4);


                    //new bitmap based on values defined
                    Bitmap newBMP_ = new Bitmap(bmps[i], 500, resize_height);
                    //save bitmap with manipulated file name 
                    newBMP_.Save(new_nme + "_1" + nme_ext, bmps[i].RawFormat);
                    //console writeline for comparison
                    Console.WriteLine("original =\t" + bmps[i].Width.ToString() + "x" + bmps[i].Height.ToString() + "\nresized =\t" + newBMP_.Width.ToString() + "x" + newBMP_.Height.ToString());
                    newBMP_.Dispose();
                }
                else
                {
                    //if none of the above conditions applies print out original size
                    Console.WriteLine("original = \t" + bmps[i].Width.ToString()+"x" + bmps[i].Height.ToString());
                    //don't do anything to the bitmap file
                }

                //release the decoded bitmap and its buffer before the next file
                bmps[i].Dispose();
                bmps[i] = null;

            }
            //console write out for extra manueverability
            //should not be needed if visual studio
            timer.Stop();
            // ElapsedMilliseconds is the whole-millisecond total across all files.
            Console.WriteLine("done in " + timer.ElapsedMilliseconds.ToString()+" ms\npress any key");
            // Waits for a key so the console window stays open when the tool is started outside a
            // terminal.
            Console.ReadKey();
        }
    }
}
