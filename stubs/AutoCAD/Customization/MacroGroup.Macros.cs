// Part of the stand-in for AutoCAD's Autodesk.AutoCAD.Customization.MacroGroup: a macro made with its help text,
// type and images, and a macro added to the group.
namespace Autodesk.AutoCAD.Customization
{
    public partial class MacroGroup
    {
        public MenuMacro CreateMenuMacro(string name, string command, string tag, string helpString, MacroType type, string smallImage, string largeImage)
        {
            var m = CreateMenuMacro(name, command, tag);
            m.macro.HelpString = helpString;
            m.macro.MacroType = type;
            return m;
        }

        public void AddMacro(MenuMacro macro)
        {
            if (!MenuMacros.Contains(macro)) MenuMacros.Add(macro);
        }
    }
}
