// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.Application: the documents, system variables
// and dialogs. Modal dialogs are the add-in's real WinForms forms, shown with ShowDialog.
using System;
using System.Windows.Forms;
namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        public static DocumentCollection DocumentManager => Core.Application.DocumentManager;
        public static object GetSystemVariable(string name) => Core.Application.GetSystemVariable(name);
        public static void SetSystemVariable(string name, object value) => Core.Application.SetSystemVariable(name, value);
        public static event SystemVariableChangedEventHandler SystemVariableChanged { add => Core.Application.SystemVariableChanged += value; remove => Core.Application.SystemVariableChanged -= value; }
        public static event EventHandler Idle { add => Core.Application.Idle += value; remove => Core.Application.Idle -= value; }
        public static event EventHandler QuitWillStart { add => Core.Application.QuitWillStart += value; remove => Core.Application.QuitWillStart -= value; }
        public static event EventHandler BeginQuit { add => Core.Application.BeginQuit += value; remove => Core.Application.BeginQuit -= value; }
        public static void ShowAlertDialog(string message) => Core.Application.ShowAlertDialog(message);
        public static void UpdateScreen() { }
        public static Version Version => Core.Application.Version;
        public static Windows.Window MainWindow => Core.Application.MainWindow;
        public static object AcadApplication { get; } = new Interop.AcadApplication();
        public static object Preferences { get; } = new Interop.AcadPreferences();
        public static DialogResult ShowModalDialog(Form formToShow) => ShowModalDialog(null, formToShow, true);
        public static DialogResult ShowModalDialog(IWin32Window owner, Form formToShow) => ShowModalDialog(owner, formToShow, true);
        /// <summary>
        /// Here owner and persist are ignored, and the form is always centered on screen and shown
        /// with ShowDialog; AutoCAD can instead restore its saved size and position.
        /// </summary>
        public static DialogResult ShowModalDialog(IWin32Window owner, Form formToShow, bool persist)
        {
            formToShow.StartPosition = FormStartPosition.CenterScreen;
            return formToShow.ShowDialog();
        }
        public static void ShowModelessDialog(Form formToShow) => ShowModelessDialog(null, formToShow, true);
        public static void ShowModelessDialog(IWin32Window owner, Form formToShow) => ShowModelessDialog(owner, formToShow, true);
        /// <summary>
        /// Here owner and persist are ignored and the form is shown with no owner.
        /// </summary>
        public static void ShowModelessDialog(IWin32Window owner, Form formToShow, bool persist) => formToShow.Show();
    }
}
