// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.SystemVariableChangedEventArgs and its handler.
using System;
namespace Autodesk.AutoCAD.ApplicationServices
{
    public partial class SystemVariableChangedEventArgs : EventArgs
    {
        public SystemVariableChangedEventArgs(string name, bool changed) { Name = name; Changed = changed; }
        public string Name { get; }
        public bool Changed { get; }
    }
    public delegate void SystemVariableChangedEventHandler(object sender, SystemVariableChangedEventArgs e);
}
