// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.ResultCode: the group codes of XData values.
namespace Autodesk.AutoCAD.Runtime
{
    public enum ResultCode
    {
        XDataAsciiString = 1000,
        XDataRegAppName = 1001,
        XDataBinaryChunk = 1004
    }
}
