// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput.PointMonitorEventArgs: the context of the point
// under the cursor (017's error dots keep their size on screen by it).
namespace Autodesk.AutoCAD.EditorInput
{
    public partial class PointMonitorEventArgs
    {
        public InputPointContext Context { get; } = new InputPointContext();
    }
}
