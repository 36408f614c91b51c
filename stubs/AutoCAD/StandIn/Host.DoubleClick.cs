// Part of the AutoCAD stand-in: DBLCLICK handle, a double-click on an entity as AutoCAD does it. The entity
// becomes the implied selection, the editor enters its quiescent state, and the macro of the menu
// customization's last double-click action for the entity's kind (BLOCKREF for a block reference) runs.
using System;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.DatabaseServices;
using App = Autodesk.AutoCAD.ApplicationServices.Core.Application;
namespace Autodesk.AutoCAD.StandIn
{
    public static partial class Host
    {
        private static void DoubleClick(Document doc, string handle)
        {
            if (!Click(doc, handle, out var id)) return;
            doc.Editor.RaiseEnteringQuiescentState();
            var kind = id.Target is BlockReference ? "BLOCKREF" : id.Target.GetRXClass().DxfName;
            var cui = new CustomizationSection(App.GetSystemVariable("MENUNAME") + ".cuix");
            var action = cui.MenuGroup.DoubleClickActions.LastOrDefault(a => a.DxfName.Equals(kind, StringComparison.OrdinalIgnoreCase));
            var macro = action?.DoubleClickCmd?.MenuMacroReference.Macro?.Command;
            if (macro == null) HostIO.WriteLine("No double-click action for " + kind + ".");
            else Queue(macro.Replace("^C", ""));
        }

        /// <summary>A user's click on the entity of the handle (CLICK, DBLCLICK, the host program's RCLICK): it becomes the
        /// implied selection, picked by point, or with add is added to what was picked before.</summary>
        public static bool Click(Document doc, string handle, out ObjectId id, bool add = false)
        {
            id = ObjectId.Null;
            if (!long.TryParse(handle.Split('@')[0], System.Globalization.NumberStyles.HexNumber, null, out var h)
                || !doc.Database.TryGetObjectId(new Handle(h), out id) || id.IsErased)
            {
                HostIO.WriteLine("No entity " + handle + ".");
                return false;
            }
            doc.Editor.Pick(id, add);
            return true;
        }
    }
}
