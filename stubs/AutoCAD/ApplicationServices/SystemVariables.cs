// Part of the AutoCAD stand-in: the system variables it knows, some kept by the active drawing.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
namespace Autodesk.AutoCAD.ApplicationServices
{
    internal static partial class SystemVariables
    {
        /// <summary>
        /// One table for the whole process, so drawing-saved variables such as INSUNITS, CELTYPE,
        /// TEXTSTYLE, DIMSCALE and LUNITS keep one value across all open documents here, whereas
        /// AutoCAD keeps them per drawing.
        /// </summary>
        private static readonly Dictionary<string, object> Values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
        {
            ["CMDECHO"] = (short)1, ["OSMODE"] = (short)0, ["FILEDIA"] = (short)1, ["CMDDIA"] = (short)1, ["ATTREQ"] = (short)1,
            ["ATTDIA"] = (short)0, ["PICKFIRST"] = (short)1, ["TILEMODE"] = (short)1, ["CTAB"] = "Model", ["ACADVER"] = "24.0s (stand-in)",
            ["LWDISPLAY"] = 0, ["HIGHLIGHT"] = (short)1, ["NOMUTT"] = (short)0, ["MEASUREMENT"] = (short)1, ["LUNITS"] = (short)2,
            ["LUPREC"] = (short)4, ["DIMSCALE"] = 1.0, ["SNAPMODE"] = 0, ["GRIDMODE"] = 0, ["REGENMODE"] = (short)1,
            ["PROXYNOTICE"] = (short)1, ["SAVETIME"] = (short)10, ["LOCALE"] = "ENU", ["VIEWCTR"] = new Geometry.Point3d(0, 0, 0),
            ["VIEWSIZE"] = 100.0, ["SCREENSIZE"] = new Geometry.Point2d(1024, 768), ["CLIPROMPTLINES"] = (short)3,
            ["SELECTIONPREVIEW"] = (short)3, ["DYNMODE"] = (short)0, ["PLINEWID"] = 0.0, ["TEXTSTYLE"] = "Standard",
            ["ROAMABLEROOTPREFIX"] = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "/",
            ["LOCALROOTPREFIX"] = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "/",
            ["MYDOCUMENTSPREFIX"] = Environment.GetFolderPath(Environment.SpecialFolder.Personal),
            ["USERS1"] = "", ["USERS2"] = "", ["USERI1"] = (short)0, ["USERR1"] = 0.0, ["MENUNAME"] = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "/acad", ["DBMOD"] = (short)0,
            ["INSUNITS"] = (short)4, ["BLOCKEDITOR"] = (short)0, ["LINESMOOTHING"] = 0, ["HQGEOM"] = 0, ["CELTYPE"] = "ByLayer",
            ["SNAPUNIT"] = new Geometry.Point2d(10, 10), ["GRIDUNIT"] = new Geometry.Point2d(10, 10), ["COLORTHEME"] = 0, ["VPCONTROL"] = 1,
            ["PICKADD"] = (short)2, ["NAVVCUBEDISPLAY"] = (short)3, ["MIRRTEXT"] = (short)0, ["GRIDDISPLAY"] = (short)2, ["ACTRECPATH"] = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "/Actions", ["ORTHOMODE"] = (short)0, ["PDMODE"] = 0, ["PDSIZE"] = 0.0, ["TEXTSIZE"] = 2.5, ["LTSCALE"] = 1.0,
        };
        public static object Get(string name)
        {
            var doc = Core.Application.DocumentManager.MdiActiveDocument;
            var db = doc?.Database;
            switch (name.ToUpperInvariant())
            {
                case "DWGNAME": return doc == null ? "" : System.IO.Path.GetFileName(doc.Name);
                case "DWGPREFIX": return doc == null ? "" : System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(doc.Name)) + "/";
                case "DWGTITLED": return (short)(doc != null && doc.IsNamedDrawing ? 1 : 0);
                case "CLAYER": return db == null ? "0" : ((SymbolTableRecord)db.Clayer.Target).Name;
                case "TEXTSIZE": return db?.Textsize ?? 2.5;
                case "LTSCALE": return db?.Ltscale ?? 1.0;
                case "PDMODE": return db?.Pdmode ?? 0;
                case "PDSIZE": return db?.Pdsize ?? 0.0;
                case "INSBASE": return db?.Insbase ?? Geometry.Point3d.Origin;
                case "EXTMIN": return db?.Extmin;
                case "EXTMAX": return db?.Extmax;
                case "ORTHOMODE": return (short)((db?.Orthomode ?? false) ? 1 : 0);
            }
            if (Values.TryGetValue(name, out var v)) return v;
            throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "Unknown system variable " + name);
        }
        public static void Set(string name, object value)
        {
            var db = Core.Application.DocumentManager.MdiActiveDocument?.Database;
            switch (name.ToUpperInvariant())
            {
                case "CLAYER": if (db != null) db.Clayer = ((SymbolTable)db.LayerTableId.Target)[Convert.ToString(value)]; return;
                case "TEXTSIZE": if (db != null) db.Textsize = Convert.ToDouble(value); return;
                case "LTSCALE": if (db != null) db.Ltscale = Convert.ToDouble(value); return;
                case "PDMODE": if (db != null) db.Pdmode = Convert.ToInt32(value); return;
                case "PDSIZE": if (db != null) db.Pdsize = Convert.ToDouble(value); return;
                case "ORTHOMODE": if (db != null) db.Orthomode = Convert.ToInt32(value) != 0; return;
                // DBMOD is not among these, so it can be set here, though it is read-only in
                // AutoCAD.
                case "DWGNAME": case "DWGPREFIX": case "DWGTITLED": case "ACADVER": case "EXTMIN": case "EXTMAX":
                    throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, name + " is read-only");
            }
            if (!Values.ContainsKey(name)) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "Unknown system variable " + name);
            var old = Values[name];
            Values[name] = old != null && value != null && old.GetType() != value.GetType() && value is IConvertible ? Convert.ChangeType(value, old.GetType()) : value;
        }
    }
}
