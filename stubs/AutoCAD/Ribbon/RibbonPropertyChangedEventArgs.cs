// Stand-in for AutoCAD's Autodesk.Windows.RibbonPropertyChangedEventArgs: a combo's item before and after a change.
using System;
namespace Autodesk.Windows
{
    public partial class RibbonPropertyChangedEventArgs : EventArgs
    {
        public RibbonPropertyChangedEventArgs(object oldValue, object newValue) { OldValue = oldValue; NewValue = newValue; }
        public object OldValue { get; }
        public object NewValue { get; }
    }
}
