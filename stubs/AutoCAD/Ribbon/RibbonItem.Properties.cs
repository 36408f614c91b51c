// Part of the stand-in for AutoCAD's Autodesk.Windows.RibbonItem: what 004's ribbon sets on an item. Its images,
// orientation and tool tip are WPF objects in AutoCAD; the stand-in keeps them as they are given (never shown).
using System.Windows.Input;
namespace Autodesk.Windows
{
    public partial class RibbonItem
    {
        public string Name { get; set; }
        public bool IsVisible { get; set; } = true;
        public bool IsEnabled { get; set; } = true;
        public object Image { get; set; }
        public object LargeImage { get; set; }
        public bool ShowText { get; set; }
        public bool ShowImage { get; set; }
        public RibbonItemSize Size { get; set; }
        public object Orientation { get; set; }
        public object ToolTip { get; set; }
        public string KeyTip { get; set; }
        public string Description { get; set; }
        public object Tag { get; set; }
        public double MinWidth { get; set; }
        public double Width { get; set; }
        public string GroupName { get; set; }
        public RibbonItemResizeStyles ResizeStyle { get; set; }
        public object CommandParameter { get; set; }
        public ICommand CommandHandler { get; set; }
        public bool IsCheckable { get; set; }
        public bool IsChecked { get; set; }
    }
}
