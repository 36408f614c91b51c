// Plain stand-in for Inventor's Inventor.ApprenticeServerDocument, a file opened by the Apprentice Server.
namespace Inventor
{
    public abstract class ApprenticeServerDocument
    {
        public abstract PropertySets PropertySets { get; }
    }
}
