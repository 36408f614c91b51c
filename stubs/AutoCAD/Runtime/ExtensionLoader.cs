// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.ExtensionLoader: NETLOAD of a managed plug-in by its file, as
// the host loads the plug-ins named on its command line.
using System;
using System.IO;
using System.Linq;
namespace Autodesk.AutoCAD.Runtime
{
    public static partial class ExtensionLoader
    {
        public static bool IsLoaded(string assemblyPath) =>
            AppDomain.CurrentDomain.GetAssemblies().Any(a => !a.IsDynamic && SamePath(a.Location, assemblyPath));

        public static void Load(string assemblyPath)
        {
            if (!File.Exists(assemblyPath)) throw new FileNotFoundException("Could not load " + assemblyPath, assemblyPath);
            StandIn.Host.Load(assemblyPath);
        }

        private static bool SamePath(string a, string b) =>
            !string.IsNullOrEmpty(a) && string.Equals(Path.GetFullPath(a), Path.GetFullPath(b.Replace('\\', '/')), StringComparison.Ordinal);
    }
}
