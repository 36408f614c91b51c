// Stand-in for AutoCAD's Autodesk.Windows.RibbonItemEventArgs: the ribbon item an event is about.
using System;
namespace Autodesk.Windows
{
    public partial class RibbonItemEventArgs : EventArgs
    {
        public RibbonItemEventArgs(object item) { Item = item; }
        public object Item { get; }
    }
}
