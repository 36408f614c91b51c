// Stand-in for AutoCAD's Autodesk.AutoCAD.GraphicsInterface.WorldDraw, ViewportDraw and WorldGeometry: the
// host has no renderer, so what is drawn is accepted and not shown.
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.GraphicsInterface
{
    public abstract partial class WorldDraw
    {
        public WorldGeometry Geometry { get; } = new WorldGeometry();
        public SubEntityTraits SubEntityTraits { get; } = new SubEntityTraits();
        /// <summary>
        /// These are fixed values: every draw looks like a standard display that is neither dragged
        /// nor aborted. AutoCAD reports the actual regeneration and drag state.
        /// </summary>
        public RegenType RegenType => RegenType.StandardDisplay;
        public bool RegenAbort => false;
        public bool IsDragging => false;
    }
    public abstract partial class ViewportDraw : WorldDraw { }
    public partial class WorldGeometry
    {
        public bool Draw(Drawable value) => true;
        public bool Polyline(Point3dCollection points, Vector3d normal, System.IntPtr subEntityMarker) => true;
        public bool Polygon(Point3dCollection points) => true;
        public bool Circle(Point3d center, double radius, Vector3d normal) => true;
        public bool WorldLine(Point3d startPoint, Point3d endPoint) => true;
        public bool Text(Point3d position, Vector3d normal, Vector3d direction, double height, double width, double oblique, string message) => true;
        public void PushModelTransform(Matrix3d matrix) { }
        public void PopModelTransform() { }
    }
    public partial class SubEntityTraits
    {
        public short Color { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId LayerId { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId LineTypeId { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.LineWeight LineWeight { get; set; }
        public FillType FillType { get; set; }
    }
    public enum FillType { FillAlways = 1, FillNever = 2 }
    public enum RegenType { StandardDisplay = 2, HideOrShadeCommand = 3, ShadedDisplay = 4, ForExplode = 5, ForExtents = 6 }
}
