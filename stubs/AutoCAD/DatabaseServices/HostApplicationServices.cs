// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.
using System.IO;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class HostApplicationServices
    {
        public static HostApplicationServices Current { get; } = new HostApplicationServices();
        /// <summary>The drawing that commands work on: the active document's.</summary>
        public static Database WorkingDatabase
        {
            get => working ?? ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument?.Database;
            set => working = value;
        }
        private static Database working;
        public string FindFile(string fileName, Database database, FindFileHint hint)
        {
            if (File.Exists(fileName)) return Path.GetFullPath(fileName);
            throw new Runtime.Exception(Runtime.ErrorStatus.FileNotFound, fileName);
        }
        public string GetEnvironmentVariable(string name) => System.Environment.GetEnvironmentVariable(name) ?? "";
    }
    public enum FindFileHint { Default = 0, FontFile = 1, CompiledShapeFile = 2, TrueTypeFontFile = 3, EmbeddedImageFile = 4, XRefDrawing = 5, PatternFile = 6, ArxApplication = 7, FontMapFile = 8 }
}
