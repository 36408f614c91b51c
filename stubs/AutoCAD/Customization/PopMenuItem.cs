// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.PopMenuItem: an item of a pop-up menu that runs a macro.
namespace Autodesk.AutoCAD.Customization
{
    public partial class PopMenuItem
    {
        public PopMenuItem(MenuMacro macro, string name, PopMenu parent, int index) { MenuMacro = macro; Name = name; Parent = parent; }
        public string Name { get; set; }
        public MenuMacro MenuMacro { get; }
        public PopMenu Parent { get; }
    }
}
