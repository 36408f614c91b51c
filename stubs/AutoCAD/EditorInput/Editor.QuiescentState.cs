// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput.Editor: the quiescent-state event, raised by the host.
using System;
namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class Editor
    {
        internal void RaiseEnteringQuiescentState() => EnteringQuiescentState?.Invoke(this, EventArgs.Empty);
    }
}
