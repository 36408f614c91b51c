// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.CustomizationSection: a menu customization file
// (.cuix) held in memory, read from and saved to the file in the stand-in's own XML form. A file that does
// not exist yet starts as AutoCAD's main menu group with its "Block" double-click action.
using System.IO;
using System.Linq;
using System.Xml.Linq;
namespace Autodesk.AutoCAD.Customization
{
    public partial class CustomizationSection
    {
        private const string Default = "<CustomizationSection><MenuGroup Name=\"ACAD\"><MacroGroup Name=\"ACAD\">" +
            "<MenuMacro Name=\"Block Editor\" ElementID=\"ID_Bedit\" Command=\"^C^C_bedit\" /></MacroGroup>" +
            "<DoubleClickAction Name=\"Block\" ElementID=\"EID_DblClkBlock\" DxfName=\"BLOCKREF\" MacroID=\"ID_Bedit\" /></MenuGroup></CustomizationSection>";
        private string saved;

        public CustomizationSection(string fileName)
        {
            CUIFileName = fileName;
            saved = File.Exists(fileName) ? File.ReadAllText(fileName) : Default;
            var g = XElement.Parse(saved).Element("MenuGroup");
            MenuGroup = new MenuGroup(g.Attribute("Name").Value);
            foreach (var m in g.Elements("MacroGroup"))
            {
                var group = new MacroGroup(m.Attribute("Name").Value, MenuGroup);
                foreach (var x in m.Elements("MenuMacro"))
                    group.CreateMenuMacro(x.Attribute("Name").Value, x.Attribute("Command").Value, x.Attribute("ElementID").Value);
            }
            foreach (var d in g.Elements("DoubleClickAction"))
            {
                var action = new DoubleClickAction(MenuGroup, d.Attribute("Name").Value, -1)
                {
                    Description = (string)d.Attribute("Description") ?? "",
                    ElementID = (string)d.Attribute("ElementID") ?? "",
                    DxfName = (string)d.Attribute("DxfName") ?? ""
                };
                action.DoubleClickCmd = new DoubleClickCmd(action) { MacroID = (string)d.Attribute("MacroID") ?? "" };
            }
            foreach (var f in XElement.Parse(saved).Elements("PartialCuiFile")) PartialCuiFiles.Add(f.Attribute("Name").Value);
            saved = ToXml();
        }

        public string CUIFileName { get; }
        public MenuGroup MenuGroup { get; }

        /// <summary>True when the customization differs from what the file holds.</summary>
        public bool IsModified => ToXml() != saved;

        public bool Save()
        {
            saved = ToXml();
            File.WriteAllText(CUIFileName, saved);
            return true;
        }

        /// <summary>
        /// Only the menu group's name, macro groups, macros and double-click actions, plus the
        /// partial file names, are written, so pop-up menus and macro help text and type are lost
        /// on saving, whereas AutoCAD saves the whole customization.
        /// </summary>
        private string ToXml() => new XElement("CustomizationSection",
            new XElement("MenuGroup", new XAttribute("Name", MenuGroup.Name),
                MenuGroup.MacroGroups.Select(m => new XElement("MacroGroup", new XAttribute("Name", m.Name),
                    m.MenuMacros.Select(x => new XElement("MenuMacro", new XAttribute("Name", x.Name),
                        new XAttribute("ElementID", x.ElementID), new XAttribute("Command", x.macro.Command))))),
                MenuGroup.DoubleClickActions.Select(d => new XElement("DoubleClickAction", new XAttribute("Name", d.Name),
                    new XAttribute("Description", d.Description), new XAttribute("ElementID", d.ElementID),
                    new XAttribute("DxfName", d.DxfName), new XAttribute("MacroID", d.DoubleClickCmd?.MacroID ?? "")))),
            PartialCuiFiles.Select(f => new XElement("PartialCuiFile", new XAttribute("Name", f)))).ToString();
    }
}
