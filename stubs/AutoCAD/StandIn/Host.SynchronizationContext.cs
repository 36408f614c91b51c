// Part of the AutoCAD stand-in's host: no WinForms synchronization context on the command thread. Under Mono a
// WCF call made on a thread that has one (as a dialog's handlers do) waits for that same thread and times out;
// in AutoCAD such a call returns.
namespace Autodesk.AutoCAD.StandIn
{
    public static partial class Host
    {
        private static readonly bool noSynchronizationContext = NoSynchronizationContext();

        private static bool NoSynchronizationContext()
        {
            System.Windows.Forms.WindowsFormsSynchronizationContext.AutoInstall = false;
            return true;
        }
    }
}
