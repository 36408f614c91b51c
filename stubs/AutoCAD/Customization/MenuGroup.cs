// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.MenuGroup: the macro groups and double-click actions
// of a customization file.
namespace Autodesk.AutoCAD.Customization
{
    public partial class MenuGroup
    {
        internal MenuGroup(string name) { Name = name; }
        public string Name { get; set; }
        public MacroGroupCollection MacroGroups { get; } = new MacroGroupCollection();
        public DoubleClickActionCollection DoubleClickActions { get; } = new DoubleClickActionCollection();
    }
}
