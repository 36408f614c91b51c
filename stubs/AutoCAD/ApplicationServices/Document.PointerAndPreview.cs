// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.Document: the document of a native pointer (here the
// number of its window), and a preview image (the host renders nothing: a blank image of that size).
using System;
using System.Drawing;
using System.Linq;
namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class Document
    {
        public static Document Create(IntPtr unmanagedPointer) =>
            Core.Application.DocumentManager.Cast<Document>().FirstOrDefault(d => d.Window.Handle == unmanagedPointer);
        public Bitmap CapturePreviewImage(uint width, uint height)
        {
            var b = new Bitmap((int)width, (int)height);
            using (var g = Graphics.FromImage(b)) g.Clear(Color.White);
            return b;
        }
    }
}
