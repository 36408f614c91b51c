// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.ViewportTableRecord (a tiled viewport of model space; the host shows none).
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class ViewportTableRecord : SymbolTableRecord
    {
        public Point2d CenterPoint { get => Get("CenterPoint", Point2d.Origin); set => Set("CenterPoint", value); }
        public double Height { get => Get("Height", 100.0); set => Set("Height", value); }
        public double Width { get => Get("Width", 100.0); set => Set("Width", value); }
        public Point3d Target { get => Get("Target", Point3d.Origin); set => Set("Target", value); }
        public Vector3d ViewDirection { get => Get("ViewDirection", Vector3d.ZAxis); set => Set("ViewDirection", value); }
        public double ViewTwist { get => Get("ViewTwist", 0.0); set => Set("ViewTwist", value); }
    }
}
