// Stand-in for AutoCAD's prompt result classes (Autodesk.AutoCAD.EditorInput.Prompt*Result).
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.EditorInput
{
    public partial class PromptResult
    {
        internal PromptResult(PromptStatus status, string s) { Status = status; StringResult = s ?? ""; }
        public PromptStatus Status { get; }
        public string StringResult { get; }
        public override string ToString() => "(" + Status + "," + StringResult + ")";
    }
    public partial class PromptPointResult : PromptResult
    {
        internal PromptPointResult(PromptStatus s, string str, Point3d v) : base(s, str) { Value = v; }
        public Point3d Value { get; }
    }
    public partial class PromptDoubleResult : PromptResult
    {
        internal PromptDoubleResult(PromptStatus s, string str, double v) : base(s, str) { Value = v; }
        public double Value { get; }
    }
    public partial class PromptIntegerResult : PromptResult
    {
        internal PromptIntegerResult(PromptStatus s, string str, int v) : base(s, str) { Value = v; }
        public int Value { get; }
    }
    public partial class PromptEntityResult : PromptResult
    {
        internal PromptEntityResult(PromptStatus s, string str, ObjectId id, Point3d p) : base(s, str) { ObjectId = id; PickedPoint = p; }
        public ObjectId ObjectId { get; }
        public Point3d PickedPoint { get; }
    }
    public partial class PromptNestedEntityResult : PromptEntityResult
    {
        internal PromptNestedEntityResult(PromptStatus s, string str, ObjectId id, Point3d p, ObjectId[] containers, Matrix3d m) : base(s, str, id, p) { this.containers = containers; Transform = m; }
        private readonly ObjectId[] containers;
        public ObjectId[] GetContainers() => containers ?? new ObjectId[0];
        public Matrix3d Transform { get; }
    }
    public partial class PromptSelectionResult
    {
        internal PromptSelectionResult(PromptStatus s, SelectionSet v) { Status = s; Value = v; }
        public PromptStatus Status { get; }
        public SelectionSet Value { get; }
    }
}
