// Stand-in for AutoCAD's Autodesk.Windows.RibbonCombo: a drop-down of items, one of them current; choosing another
// raises CurrentChanged.
using System;
namespace Autodesk.Windows
{
    public partial class RibbonCombo : RibbonItem
    {
        private object current;
        public RibbonItemCollection Items { get; } = new RibbonItemCollection();
        public object Current
        {
            get => current;
            set
            {
                if (Equals(current, value)) return;
                var old = current;
                current = value;
                CurrentChanged?.Invoke(this, new RibbonPropertyChangedEventArgs(old, value));
            }
        }
        public event EventHandler<RibbonPropertyChangedEventArgs> CurrentChanged;
    }
}
