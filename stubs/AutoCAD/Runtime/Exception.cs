// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.Exception: an error with an ErrorStatus.
namespace Autodesk.AutoCAD.Runtime
{
    public partial class Exception : System.Exception
    {
        public Exception() : this(ErrorStatus.NotApplicable) { }
        /// <summary>
        /// Message is KeyNotFound here, eKeyNotFound in AutoCAD.
        /// </summary>
        public Exception(ErrorStatus status) : base(status.ToString()) { ErrorStatus = status; }
        public Exception(ErrorStatus status, string message) : base(message) { ErrorStatus = status; }
        public ErrorStatus ErrorStatus { get; }
    }
}
