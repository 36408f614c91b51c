// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.ErrorStatus.
namespace Autodesk.AutoCAD.Runtime
{
    public enum ErrorStatus
    {
        OK = 0, NotImplementedYet = 1, NotApplicable = 2, InvalidInput = 3, KeyNotFound = 5, DuplicateKey = 6,
        InvalidIndex = 7, NullObjectId = 17, WasErased = 87, NotOpenForWrite = 79, WasOpenForWrite = 81,
        InvalidKey = 11, BadDxfSequence = 74, FileNotFound = 95, InvalidDwgVersion = 126, NoDatabase = 22,
        NotInDatabase = 98, DuplicateRecordName = 155, UserBreak = 212, WrongObjectType = 93, LockViolation = 425,
        InvalidObjectId = 99, NullPtr = 18
    }
}
