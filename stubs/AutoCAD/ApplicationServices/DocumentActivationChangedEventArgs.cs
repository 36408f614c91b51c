// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.DocumentActivationChangedEventArgs.
using System;
namespace Autodesk.AutoCAD.ApplicationServices
{
    public partial class DocumentActivationChangedEventArgs : EventArgs
    {
        public DocumentActivationChangedEventArgs(bool newValue) { NewValue = newValue; }
        public bool NewValue { get; }
    }
    public delegate void DocumentActivationChangedEventHandler(object sender, DocumentActivationChangedEventArgs e);
}
