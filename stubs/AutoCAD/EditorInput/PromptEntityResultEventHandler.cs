// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput.PromptEntityResultEventHandler and its event arguments.
using System;
namespace Autodesk.AutoCAD.EditorInput
{
    public partial class PromptEntityResultEventArgs : EventArgs
    {
        public PromptEntityResultEventArgs(PromptEntityResult result) { Result = result; }
        public PromptEntityResult Result { get; }
    }
    public delegate void PromptEntityResultEventHandler(object sender, PromptEntityResultEventArgs e);
}
