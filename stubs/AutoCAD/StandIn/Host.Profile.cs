// Part of the AutoCAD stand-in's host: the user's AutoCAD profile, as an add-in's installer leaves it.
// The template setting for a new drawing (the profile's QNEW template file) is kept in the host's config
// (Host.exe.config beside the host, appSettings "QNewTemplateFile", a path relative to the host's folder); a new
// drawing starts from the template it names. AutoCAD's first start for a user copies the deployment's user data
// cache (the host folder's UserDataCache, where an installer puts an add-in's partial menu) into the user's
// support folder, the folder of the main customization file (MENUNAME); files already there stay.
using System;
using System.Configuration;
using System.IO;
using App = Autodesk.AutoCAD.ApplicationServices.Core.Application;
namespace Autodesk.AutoCAD.StandIn
{
    public static partial class Host
    {
        private static readonly bool userDataCacheCopied = CopyUserDataCache();

        public static string QNewTemplateFile
        {
            get
            {
                var folder = AppDomain.CurrentDomain.BaseDirectory;
                var host = Path.Combine(folder, "Host.exe");
                var file = File.Exists(host + ".config") ? ConfigurationManager.OpenExeConfiguration(host).AppSettings.Settings["QNewTemplateFile"]?.Value : null;
                return string.IsNullOrEmpty(file) ? "" : Path.Combine(folder, file);
            }
        }

        private static bool CopyUserDataCache()
        {
            var cache = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UserDataCache");
            if (!Directory.Exists(cache)) return false;
            var support = Path.GetDirectoryName((string)App.GetSystemVariable("MENUNAME"));
            Directory.CreateDirectory(support);
            foreach (var file in Directory.GetFiles(cache))
                if (!File.Exists(Path.Combine(support, Path.GetFileName(file)))) File.Copy(file, Path.Combine(support, Path.GetFileName(file)));
            return true;
        }
    }
}
