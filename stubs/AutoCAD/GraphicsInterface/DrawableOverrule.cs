// Stand-in for AutoCAD's Autodesk.AutoCAD.GraphicsInterface.DrawableOverrule: overrides how a drawable sets
// its traits and draws; by default the drawable's own behaviour (the host draws nothing).
namespace Autodesk.AutoCAD.GraphicsInterface
{
    public abstract partial class DrawableOverrule : Runtime.Overrule
    {
        public virtual int SetAttributes(Drawable drawable, DrawableTraits traits) => 0;
        public virtual bool WorldDraw(Drawable drawable, WorldDraw wd) => true;
    }
    public abstract partial class DrawableTraits { }
    public enum SetAttributesFlags { SetAttributesFlagsNone = 0, DrawableIsAnEntity = 1, DrawableUsesNesting = 2, DrawableIsCompoundObject = 4, DrawableIsInvisible = 2097152 }
}
