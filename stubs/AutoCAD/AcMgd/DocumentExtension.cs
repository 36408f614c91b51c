// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.DocumentExtension (acmgd): a document's close and
// preview as extension methods.
using System.Drawing;
using System.Runtime.CompilerServices;
namespace Autodesk.AutoCAD.ApplicationServices
{
    public static class DocumentExtension
    {
        public static void CloseAndSave(this Document doc, string fileName) => doc.CloseAndSave(fileName);
        public static void CloseAndDiscard(this Document doc) => doc.CloseAndDiscard();
        public static Bitmap CapturePreviewImage(this Document doc, uint width, uint height) => doc.CapturePreviewImage(width, height);
    }
}
