// Stand-in for the Windows API Code Pack's Microsoft.WindowsAPICodePack.Shell.ShellFile: a file of the file
// system, with the thumbnail the shell shows for it.
using System;
using System.IO;
namespace Microsoft.WindowsAPICodePack.Shell
{
    public class ShellFile : IDisposable
    {
        private ShellFile(string path) { Path = path; Thumbnail = new ShellThumbnail(path); }
        public string Path { get; }
        public ShellThumbnail Thumbnail { get; }
        public static ShellFile FromFilePath(string path)
        {
            if (!File.Exists(path)) throw new FileNotFoundException("The file does not exist.", path);
            return new ShellFile(System.IO.Path.GetFullPath(path));
        }
        public void Dispose() { }
    }
}
