// Part of the stand-in for AutoCAD's Autodesk.Windows.ComponentManager: the ribbon starts with the tabs of the menus
// that AutoCAD loads at its start, the partial menus of the main customization file (MENUNAME).
using Autodesk.AutoCAD.Customization;
using App = Autodesk.AutoCAD.ApplicationServices.Core.Application;
namespace Autodesk.Windows
{
    public static partial class ComponentManager
    {
        static ComponentManager()
        {
            foreach (var file in new CustomizationSection(App.GetSystemVariable("MENUNAME") + ".cuix").PartialCuiFiles)
                CustomizationSection.LoadRibbonTabs(file, Ribbon);
        }
    }
}
