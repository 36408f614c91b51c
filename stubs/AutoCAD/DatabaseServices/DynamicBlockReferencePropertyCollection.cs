// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DynamicBlockReferencePropertyCollection (the stand-in has no dynamic blocks: always empty).
using System.Collections;
using System.Collections.Generic;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class DynamicBlockReferencePropertyCollection : IEnumerable
    {
        public int Count => 0;
        public IEnumerator GetEnumerator() => new List<object>().GetEnumerator();
    }
}
