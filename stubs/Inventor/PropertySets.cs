// Plain stand-in for Inventor's property sets: Inventor.PropertySets, Inventor.PropertySet, Inventor.Property
// and the picture a property holds (Inventor.IPictureDisp).
namespace Inventor
{
    public abstract class PropertySets
    {
        public abstract PropertySet this[object Index] { get; }
    }
    public abstract class PropertySet
    {
        public abstract Property Item(object Index);
    }
    public abstract class Property
    {
        public abstract object Value { get; }
    }
    public interface IPictureDisp { }
}
