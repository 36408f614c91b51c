// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.Core.Application: the documents and system variables.
using System;
using System.Collections.Generic;
namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    public static partial class Application
    {
        public static DocumentCollection DocumentManager { get; } = new DocumentCollection();
        public static object GetSystemVariable(string name) => SystemVariables.Get(name);
        public static void SetSystemVariable(string name, object value)
        {
            SystemVariables.Set(name, value);
            SystemVariableChanged?.Invoke(null, new SystemVariableChangedEventArgs(name, true));
        }
        public static event SystemVariableChangedEventHandler SystemVariableChanged;
        public static event EventHandler Idle;
        public static event EventHandler QuitWillStart;
        public static event EventHandler BeginQuit;
        /// <summary>
        /// Writes the message to the host's output instead of showing AutoCAD's alert box.
        /// </summary>
        public static void ShowAlertDialog(string message) => StandIn.HostIO.WriteLine("** " + message);
        public static void UpdateScreen() { }
        /// <summary>
        /// Always 24.0 here.
        /// </summary>
        public static Version Version => new Version(24, 0);
        internal static void RaiseIdle() => Idle?.Invoke(null, EventArgs.Empty);
        internal static void RaiseQuit() { QuitWillStart?.Invoke(null, EventArgs.Empty); BeginQuit?.Invoke(null, EventArgs.Empty); }
    }
}
