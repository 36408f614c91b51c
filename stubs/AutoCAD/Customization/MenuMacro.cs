// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.MenuMacro: a macro of a macro group, found by its
// element ID.
namespace Autodesk.AutoCAD.Customization
{
    public partial class MenuMacro
    {
        internal MenuMacro(string name, string command, string elementID) { Name = name; ElementID = elementID; macro = new Macro { Command = command }; }
        public string Name { get; set; }
        public string ElementID { get; set; }
        public Macro macro { get; }
    }
}
