// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.CommandEventArgs and its handler.
using System;
namespace Autodesk.AutoCAD.ApplicationServices
{
    public partial class CommandEventArgs : EventArgs
    {
        public CommandEventArgs(string name) { GlobalCommandName = name; }
        public string GlobalCommandName { get; }
    }
    public delegate void CommandEventHandler(object sender, CommandEventArgs e);
    public partial class UnknownCommandEventArgs : EventArgs
    {
        public UnknownCommandEventArgs(string name) { GlobalCommandName = name; }
        public string GlobalCommandName { get; }
    }
    public delegate void UnknownCommandEventHandler(object sender, UnknownCommandEventArgs e);
}
