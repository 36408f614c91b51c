// Part of the AutoCAD stand-in's host: AutoCAD's template setting for a new drawing (the profile's QNEW
// template file), which an add-in's installer sets to the add-in's drawing template. The stand-in keeps
// that setting in the host's config (Host.exe.config beside the host, appSettings "QNewTemplateFile", a path
// relative to the host's folder); a new drawing starts from the template it names.
using System;
using System.Configuration;
using System.IO;
namespace Autodesk.AutoCAD.StandIn
{
    public static partial class Host
    {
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
    }
}
