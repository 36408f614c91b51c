// Part of the stand-in for AutoCAD's Autodesk.AutoCAD.Customization.CustomizationSection: the ribbon tabs of a menu
// file, put on the ribbon (kept in memory, not shown) as AutoCAD does when it loads the menu. A tab's id is its menu
// group's name and its element id (MENUGROUP.ElementID); a "\n" in a label breaks the line.
using System;
using System.IO;
using System.Xml.Linq;
using Autodesk.Windows;
namespace Autodesk.AutoCAD.Customization
{
    public partial class CustomizationSection
    {
        /// <summary>Adds the ribbon tabs of the menu file that the ribbon does not hold yet.</summary>
        public static void LoadRibbonTabs(string fileName, RibbonControl ribbon)
        {
            if (!File.Exists(fileName)) return;
            var group = XElement.Load(fileName).Element("MenuGroup");
            foreach (var t in group.Elements("RibbonTab"))
            {
                var tab = new RibbonTab { Id = group.Attribute("Name").Value + "." + t.Attribute("ElementID").Value, Name = (string)t.Attribute("Name"), Title = (string)t.Attribute("Title") };
                if (ribbon.FindTab(tab.Id) != null) continue;
                foreach (var p in t.Elements("RibbonPanel"))
                {
                    var source = new RibbonPanelSource { Id = (string)p.Attribute("ElementID"), Title = (string)p.Attribute("Title") };
                    AddItems(p, source.Items);
                    tab.Panels.Add(new RibbonPanel { Source = source });
                }
                ribbon.Tabs.Add(tab);
            }
        }

        private static void AddItems(XElement parent, RibbonItemCollection items)
        {
            foreach (var x in parent.Elements())
            {
                RibbonItem item;
                if (x.Name == "RibbonRowPanel") { var row = new RibbonRowPanel(); AddItems(x, row.Items); item = row; }
                else if (x.Name == "RibbonRowBreak") item = new RibbonRowBreak();
                else item = new RibbonButton { ShowText = true };
                item.Id = (string)x.Attribute("ElementID");
                item.Text = ((string)x.Attribute("Text"))?.Replace("\\n", Environment.NewLine);
                items.Add(item);
            }
        }
    }
}
