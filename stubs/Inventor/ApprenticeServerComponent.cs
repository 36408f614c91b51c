// Plain stand-in for Inventor's Apprentice Server (Inventor.ApprenticeServerComponent), which opens Inventor
// files outside Inventor. Inventor cannot be had here, so no file can be opened.
namespace Inventor
{
    public class ApprenticeServerComponent
    {
        public ApprenticeServerDocument Open(string FullDocumentName) =>
            throw new System.NotSupportedException("Inventor's Apprentice Server is not available to open " + FullDocumentName + ".");
    }
}
