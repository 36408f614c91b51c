// Stand-in for AutoCAD's text alignment enums (TextHorizontalMode, TextVerticalMode, AttachmentPoint).
namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum TextHorizontalMode { TextLeft = 0, TextCenter = 1, TextRight = 2, TextAlign = 3, TextMid = 4, TextFit = 5 }
    public enum TextVerticalMode { TextBase = 0, TextBottom = 1, TextVerticalMid = 2, TextTop = 3 }
    public enum AttachmentPoint
    {
        TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6,
        BottomLeft = 7, BottomCenter = 8, BottomRight = 9, BaseLeft = 20, BaseCenter = 21, BaseRight = 22,
        BaseAlign = 12, BottomAlign = 13, MiddleAlign = 14, TopAlign = 15, BaseFit = 16, BottomFit = 17,
        MiddleFit = 18, TopFit = 19, BaseMid = 23, BottomMid = 24, MiddleMid = 25, TopMid = 26
    }
}
