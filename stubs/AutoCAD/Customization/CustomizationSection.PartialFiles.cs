// Part of the stand-in for AutoCAD's Autodesk.AutoCAD.Customization.CustomizationSection: the file's base name,
// the partial files loaded with it (kept in the file), and saving with or without a check of the file's menus.
using System.IO;
namespace Autodesk.AutoCAD.Customization
{
    public partial class CustomizationSection
    {
        public CustomizationSection(string fileName, bool loadPartialCuiFiles) : this(fileName) { }
        public string CUIFileBaseName => Path.GetFileNameWithoutExtension(CUIFileName);
        public PartialCuiFileCollection PartialCuiFiles { get; } = new PartialCuiFileCollection();
        public bool Save(bool checkForDuplicates) => Save();
    }
}
