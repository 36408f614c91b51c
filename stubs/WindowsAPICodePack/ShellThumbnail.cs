// Stand-in for the Windows API Code Pack's Microsoft.WindowsAPICodePack.Shell.ShellThumbnail: an image file
// scaled into the thumbnail's square (its proportions kept), any other file the icon of its kind.
using System;
using System.Drawing;
namespace Microsoft.WindowsAPICodePack.Shell
{
    public class ShellThumbnail
    {
        private readonly string path;
        internal ShellThumbnail(string path) { this.path = path; }
        /// <summary>The thumbnail in the shell's extra large size, 256 pixels square.</summary>
        public Bitmap ExtraLargeBitmap => Scaled(256);

        private Bitmap Scaled(int size)
        {
            Image source;
            try { source = Image.FromFile(path); }
            catch (OutOfMemoryException) { source = Icon.ExtractAssociatedIcon(path).ToBitmap(); }
            using (source)
            {
                double scale = Math.Min((double)size / source.Width, (double)size / source.Height);
                var result = new Bitmap(size, size);
                using (var g = Graphics.FromImage(result))
                {
                    g.Clear(Color.White);
                    int w = (int)Math.Round(source.Width * scale), h = (int)Math.Round(source.Height * scale);
                    g.DrawImage(source, (size - w) / 2, (size - h) / 2, w, h);
                }
                return result;
            }
        }
    }
}
