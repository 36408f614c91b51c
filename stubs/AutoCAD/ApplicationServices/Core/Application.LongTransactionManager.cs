// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.Core.Application: its long transaction manager.
namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    public static partial class Application
    {
        public static LongTransactionManager LongTransactionManager { get; } = new LongTransactionManager();
    }
}
