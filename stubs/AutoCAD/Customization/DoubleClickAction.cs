// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.DoubleClickAction: what a double-click on an object of
// a DXF type runs; a new one joins its menu group at the index (-1: at the end).
namespace Autodesk.AutoCAD.Customization
{
    public partial class DoubleClickAction
    {
        public DoubleClickAction(MenuGroup owner, string name, int index)
        {
            Name = name; Owner = owner;
            if (index < 0 || index > owner.DoubleClickActions.Count) owner.DoubleClickActions.Add(this);
            else owner.DoubleClickActions.Insert(index, this);
        }
        internal MenuGroup Owner { get; }
        public string Name { get; set; }
        public string Description { get; set; } = "";
        public string ElementID { get; set; } = "";
        public string DxfName { get; set; } = "";
        public DoubleClickCmd DoubleClickCmd { get; set; }
    }
}
