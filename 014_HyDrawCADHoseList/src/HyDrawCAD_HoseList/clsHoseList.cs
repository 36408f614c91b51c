/*
 * Sorts strings in natural order and runs an AutoCAD command that builds a hose assembly list. The
 * command checks the license and lets the user select hoses in the active drawing. It then passes
 * a resource manager to the list window before opening it modeless. CustomComparator compares
 * strings run by run, so numbers inside them compare by value. GetHoseListColumns reads the list
 * settings XML and returns the columns of the hose list's default format.
 */
using Autodesk.AutoCAD.Runtime;
using HyDrawCAD_CommonFunction;
using HyDrawCAD_DataInterface;
using RenneRen;
using HyDrawCAD2021_Utility;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data;
using System.Xml.Serialization;
using RenneRo;
using ACADApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using ACADDB = Autodesk.AutoCAD.DatabaseServices;

namespace HyDrawCAD_HoseList
{
    public class CustomComparator : System.Collections.IComparer
    {
        public CustomComparator()
        {
        }

        /// <summary>
        /// Each pass takes one maximal run of digits or of non-digits from each string. For
        /// example, "A10" and "A9" give the runs "A"/"A", which are equal, then "10"/"9"; the
        /// longer digit run is larger, so "A9" sorts first. When every compared run is equal, the
        /// length difference decides, so "A01" against "A1" returns 1.
        /// </summary>
        public int Compare(object x, object y)
        {
            int length1, length2, i, j, result;

            string Xstring = Conversions.ToString(x);
            // Operators.CompareString treats null as an empty string, so a null or empty value on
            // either side makes the pair compare as equal.
            if (Operators.CompareString(Xstring, null, false) == 0)
            {
                return 0;
            }

            string Ystring = Conversions.ToString(y);
            if (Operators.CompareString(Ystring, null, false) == 0)
            {
                return 0;
            }

            length1 = Xstring.Length;
            length2 = Ystring.Length;
            i = 0;
            j = 0;

            while ((i < length1) && (j < length2))
            {
                char ch1 = Xstring[i];
                char ch2 = Ystring[j];

                int x1, y1;
                char[] subStr1 = new char[length1 + 1];
                x1 = 0;
                char[] subStr2 = new char[length2 + 1];
                y1 = 0;

                do
                {
                    subStr1[x1] = ch1;
                    x1++;
                    i++;

                    if (i >= length1)
                        break;
                    ch1 = Xstring[i];
                }
                while (char.IsDigit(ch1) == char.IsDigit(subStr1[0]));

                do
                {
                    subStr2[y1] = ch2;
                    y1++;
                    j++;

                    if (j >= length2)
                        break;
                    ch2 = Ystring[j];
                }
                while (char.IsDigit(ch2) == char.IsDigit(subStr2[0]));

                string str1 = new string(subStr1);
                string str2 = new string(subStr2);

                // Only two numeric runs compare by value; any other pair, including a digit run
                // against a letter run, uses culture-sensitive CompareTo on the buffers.
                if ((char.IsDigit(subStr1[0]) && char.IsDigit(subStr2[0])))
                    result = CompareDigitRuns(new string(subStr1, 0, x1), new string(subStr2, 0, y1));
                else
                    result = str1.CompareTo(str2);

                if (result != 0)
                    return result;
            }

            return length1 - length2;
        }

        /// <summary>
        /// Compares digit runs without parsing them, so even very long runs cannot overflow. After
        /// leading zeros are dropped, the longer run is larger and runs of equal length compare
        /// ordinally. "007" equals "7", and "00" becomes empty, so it sorts below any nonzero run.
        /// </summary>
        private static int CompareDigitRuns(string a, string b)
        {
            a = a.TrimStart('0');
            b = b.TrimStart('0');
            if (a.Length != b.Length)
                return a.Length.CompareTo(b.Length);
            return string.CompareOrdinal(a, b);
        }
    }

    public class HoseList
    {
        private ResManager oResManager;

        [CommandMethod("HyDrawHoseList")]
        public void CreateHoseList()
        {
            //Check Product Valid
            RenneRen.CLicenseCheck oCLicenseCheck = new RenneRen.CLicenseCheck();
            string sMsg = string.Empty;
            // A failed license check ends the command before any selection is made.
            if (oCLicenseCheck.CheckLicenseOnCommandRun(ref sMsg) == false)
            {
                oCLicenseCheck = null;
                return;
            }
            else
            {
                oCLicenseCheck = null;
            }

            if (ACADApp.DocumentManager.MdiActiveDocument != null)
            {
                oResManager = new ResManager();

                ACADDB.ObjectIdCollection oHoses = null;
                // If SelectHoses returns false, nothing happens. If it returns true with no ids,
                // the user is told that no hose was selected.
                if (CCommand.SelectHoses(ACADApp.DocumentManager.MdiActiveDocument, ref oHoses) == true)
                {
                    if (oHoses.Count == 0)
                    {
                        Interaction.MsgBox(oResManager.GetString("NoHoseSelected"), Constants.vbOKOnly, oResManager.GetString("CreateHoseAssemblyList"));
                        return;
                    }
                    else
                    {
                        // The resource manager is handed over before GetInstance builds the window
                        // from the selected ids; a null instance ends the command.
                        FHoseList.SetResourceManager(oResManager);
                        FHoseList oFHoseList = FHoseList.GetInstance(oHoses);
                        if (oFHoseList == null)
                            return;

                        // The dialog is modeless, so the command returns while the window stays
                        // open.
                        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(oFHoseList);
                        oFHoseList = null;
                    }
                }
            }
        }

        /// <summary>
        /// Returns a Collection with each column's display Name as the item and its InternalName as
        /// the key. It returns null if deserializing fails, if no format matches DefaultFormat, or
        /// if that format has no columns.
        /// </summary>
        public Collection GetHoseListColumns()
        {
            Formats FormatList;
            string DefaultFormat;
            System.IO.StreamReader sr;
            string m_sListsSettingsFile;

            ListSettings globalSettings = new ListSettings();
            XmlSerializer globalXml = new XmlSerializer(typeof(ListSettings));

            MLicenseCheck.oUtility = new HyDrawCAD2021_Utility.CUtility();

            m_sListsSettingsFile = MLicenseCheck.oUtility.ListsSettingsFile;

            // The reader is opened outside the try, so an unreadable settings file throws to the
            // caller.
            sr = new System.IO.StreamReader(m_sListsSettingsFile);
            try
            {
                globalSettings = (ListSettings)globalXml.Deserialize(sr);
            }
            catch (Exception ex)
            {
                return null;
            }
            finally
            {
                sr.Close();
            }

            if (globalSettings.Lists["HoseAssemblyList"] == null)
                return null;

            DefaultFormat = globalSettings.Lists["HoseAssemblyList"].DefaultFormat;
            FormatList = null;

            for (int i = 0, loopTo = globalSettings.Lists["HoseAssemblyList"].Format.Length - 1; i <= loopTo; i++)
            {
                // Both names are trimmed and compared case-sensitively, and the first match wins.
                if (Operators.CompareString(globalSettings.Lists["HoseAssemblyList"].Format[i].Name.Trim(), DefaultFormat.Trim(), false) == 0)
                {
                    FormatList = globalSettings.Lists["HoseAssemblyList"].Format[i];
                    break;
                }
            }

            try
            {
                Collection col = null;
                if (FormatList != null)
                {
                    if (FormatList.Columns != null)
                    {
                        col = new Collection();
                        // Collection.Add throws on a duplicate key, so two columns that share an
                        // InternalName make the catch return null.
                        for (int i = 0, loopTo1 = FormatList.Columns.Length - 1; i <= loopTo1; i++)
                            col.Add(FormatList.Columns[i].Name, FormatList.Columns[i].InternalName);
                    }
                }

                return col;
            }
            catch (Exception ex2)
            {
                return null;
            }
        }
    }
}
