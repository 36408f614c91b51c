/*
 * Runs a two-step dialog that turns a given set of drawing symbols into a ports list. The top
 * panel picks a format and whether identical items are grouped. ButtNext_Click then builds
 * portListTable from the port symbols in SelectedSymbolsId, merges duplicates, copies the result
 * into DataGridPortList and sorts it. The bottom panel lets the user reorder or delete rows, then
 * either insert them as AutoCAD tables through DrawPortsList or export them through Excel. The
 * grid is the source for both outputs, and CurrentFormat, oArrayofWidth, AlignmentHashTable and
 * noOfRowsCreated are shared between steps. SetResourceManager must run before the constructor,
 * and LoadFormats (called on Load) must run before ReadPortListSettings.
 */
using System;
using System.Data;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using HyDrawControls;
using HyDrawCAD_CommonFunction;
using HyDrawCAD_DataInterface;
using HyDrawCAD_InsertSymbol;
using HyDrawCAD2021_Utility;
using HyDrawSystem;
using System.Windows.Forms;
using System.Drawing;
using RenneRo;
using System.Xml.Serialization;
using System.IO;
using Application = System.Windows.Forms.Application;
using ACADApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using System.Text;

namespace HyDrawCAD_PortList
{
    public partial class FPortList
    {
        /// <summary>
        /// Rebuilt on every ReadPortListSettings call. Its columns are the format columns with a
        /// non-empty InternalName, in format order, then "DublicateStatus" when grouping, then
        /// "Name", which holds the symbol's ObjectId. ReadSymbolData and RemoveDublicateRows rely
        /// on Name being last and the status column being second to last.
        /// </summary>
        private DataTable portListTable;
        /// <summary>
        /// Copied from the "Group identical items" checkbox in CreatePortList. It decides whether
        /// the status column exists, so the Count - 2 indexing in ReadSymbolData and
        /// RemoveDublicateRows is only meaningful while it is true.
        /// </summary>
        private bool IsGroupIdentical;
        /// <summary>
        /// Columns of the format chosen in the combo box, set by ReadPortListSettings. Null until
        /// the first run; then it keeps the last chosen format's columns.
        /// </summary>
        private Columns[] selectedColumns;
        /// <summary>
        /// Supplies ListsSettingsFile, the XML path that LoadFormats deserializes.
        /// </summary>
        private CUtility oUtility;
        /// <summary>
        /// Maps "Key" plus the upper-cased table column name to that column's IntColAlignment.
        /// DrawPortsList and SetAllignmentForCell read it: 0 is left, 1 is centre, 2 is right, and
        /// a missing key or any other value falls back to left.
        /// </summary>
        private System.Collections.Hashtable AlignmentHashTable;
        /// <summary>
        /// Created on Load for the active document. CreatePortList uses it to filter symbols, and
        /// ReadSymbolData uses it to read their properties.
        /// </summary>
        private SymbolProperty oSymbolProperty;
        /// <summary>
        /// Number of grid rows already written into drawing tables. DrawPortsList starts writing at
        /// this grid index and advances it. ButtInsert_Click resets it to 0 and loops while it is
        /// below the grid's row count.
        /// </summary>
        private short noOfRowsCreated;
        /// <summary>
        /// Selection scopes numbered from 1; ButtNext_Click passes ActivePage to CreatePortList.
        /// </summary>
        public enum SelectionType
        {
            AllPages = 1,
            ActivePage = 2,
            ActiveSelecttion = 3
        }

        /// <summary>
        /// Backs the single-instance rule in GetInstance. FPortList_Disposed clears it, so a new
        /// dialog can be created once the old one is disposed.
        /// </summary>
        private static FPortList myInstance;
        /// <summary>
        /// Set from the settings' list text size on Load, then replaced in DrawPortsList by the
        /// current format's text size. It feeds the table style and the final text height of every
        /// inserted table.
        /// </summary>
        private double textHeight;
        /// <summary>
        /// Widths of the drawing-table columns in drawing units, filled by ReadPortListSettings.
        /// </summary>
        private double[] oArrayofWidth;
        /// <summary>
        /// Deserialized list settings. Lists["PortsList"] supplies the available formats and the
        /// default format name.
        /// </summary>
        private ListSettings oPortList;
        /// <summary>
        /// kInch for imperial drawings and kMm otherwise. The table-style methods use it to pick a
        /// cell margin of 0.04 or 1.0.
        /// </summary>
        private Settings.EnumDrawingLengthUnit DrawingUnit;
        private double HeaderHeight;
        /// <summary>
        /// The symbol ids handed in by the caller. CreatePortList walks every one of them and keeps
        /// only port symbols.
        /// </summary>
        private ObjectIdCollection SelectedSymbolsId;
        /// <summary>
        /// Static, so one resource manager serves every instance. It is read in the constructor,
        /// which fails with a null reference if SetResourceManager has not been called first.
        /// </summary>
        private static ResManager resManager;
        /// <summary>
        /// The format whose heading position, units, case, sort order and text size shape both the
        /// grid and the outputs.
        /// </summary>
        private Formats CurrentFormat;
        /// <summary>
        /// Stores the shared resource manager used for captions, tooltips, prompts and messages.
        /// </summary>
        public static void SetResourceManager(ResManager oResourceManager)
        {
            resManager = oResourceManager;
        }

        /// <summary>
        /// Handlers are attached before InitializeComponent. The designer's property setters wire
        /// each control's events as the controls are assigned. After the controls exist, the
        /// resource manager relabels them and the caption.
        /// </summary>
        public FPortList(ObjectIdCollection SymbolsId)
        {
            this.Disposed += FPortList_Disposed;
            this.Load += FPortList_Load;
            this.Shown += FPortList_Shown;
            selectedColumns = null;
            oUtility = new CUtility();
            // Starts at 1, but ButtInsert_Click sets it to 0 before any table is drawn.
            noOfRowsCreated = 1;
            CurrentFormat = null;
            InitializeComponent();
            SelectedSymbolsId = SymbolsId;
            // Text is a property and cannot be passed by ref, so it is copied to a local, updated
            // by the resource manager, and written back.
            string sTemp = Text;
            resManager.UpdateFromResourceFile(Controls, ref sTemp);
            Text = sTemp;
        }

        /// <summary>
        /// Clears the static instance and the working state when the form is disposed. Cancel on
        /// the list page and Cancel while inserting both reach here through Dispose.
        /// </summary>
        private void FPortList_Disposed(object sender, EventArgs e)
        {
            myInstance = null;
            portListTable = null;
            IsGroupIdentical = false;
            selectedColumns = null;
            oUtility = null;
            oSymbolProperty = null;
        }

        /// <summary>
        /// Scales a value given for 96 DPI by the form's horizontal DPI divided by 96. For example,
        /// at 144 DPI the factor is 1.5, so 15 becomes 22.5 and callers round it to 22. A null form
        /// returns the value unchanged. If an AutoCAD exception is caught, the result stays 0.
        /// </summary>
        public static double ChangeDimValueAccordingToDPI(double Value, Form CurrentForm)
        {
            double ChangeDimValueAccordingToDPI = default;
            try
            {
                if (CurrentForm is object)
                {
                    var objGraphics = CurrentForm.CreateGraphics();
                    double dpiFactor = objGraphics.DpiX / 96f;
                    ChangeDimValueAccordingToDPI = Value * dpiFactor;
                    // The Graphics object is only needed to read DpiX, so it is released straight
                    // away.
                    objGraphics.Dispose();
                }
                else
                {
                    ChangeDimValueAccordingToDPI = Value;
                }
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }

            return ChangeDimValueAccordingToDPI;
        }

        /// <summary>
        /// Prepares the first page: only the top panel is shown and the form is sized around it.
        /// The drawing's unit system sets the initial text height and DrawingUnit, the formats are
        /// loaded into the combo, and the active-page option is selected.
        /// </summary>
        private void FPortList_Load(object sender, EventArgs e)
        {
            this.oSymbolProperty = new SymbolProperty(ACADApp.DocumentManager.MdiActiveDocument);
            PanelTop.Visible = true;
            PanelBottom.Visible = false;
            PanelBottom.Dock = DockStyle.None;
            // The form is resized around PanelTop plus DPI-scaled padding of 15 by 30 pixels.
            // PanelTop is docked only after the size is set.
            this.Width = (int)Math.Round(PanelTop.Width + ChangeDimValueAccordingToDPI(15d, this));
            this.Height = (int)Math.Round(PanelTop.Height + ChangeDimValueAccordingToDPI(30d, this));
            PanelTop.Dock = DockStyle.Top;
            var oSettings = new Settings();
            // The freshly constructed Settings is replaced by the one stored with the active
            // document.
            oSettings = CUtility.ReadData(ACADApp.DocumentManager.MdiActiveDocument);
            if (oSettings.DrawingUnit == Settings.EnumUnitType.kImperial)
            {
                textHeight = oSettings.ListTextSizeIN;
                DrawingUnit = Settings.EnumDrawingLengthUnit.kInch;
            }
            else
            {
                textHeight = oSettings.ListTextSizeMM;
                DrawingUnit = Settings.EnumDrawingLengthUnit.kMm;
            }

            // Must run before any call to ReadPortListSettings, which indexes oPortList and reads
            // the combo text filled here.
            LoadFormats();
            // Setting Checked raises RadActivePage_CheckedChanged, which gives the button its
            // highlight colour.
            RadActivePage.Checked = true;
            // Replaces the designer's fixed tooltip texts with localized ones.
            ToolTip1.SetToolTip(ButtDelete, resManager.GetString("Delete"));
            ToolTip1.SetToolTip(ButtUp, resManager.GetString("MoveUp"));
            ToolTip1.SetToolTip(ButtDown, resManager.GetString("MoveDown"));
        }

        /// <summary>
        /// Rebuilds portListTable for the chosen format, then adds one row per port symbol. A
        /// symbol counts as a port when IsValidSymbol accepts it and its component type contains
        /// "Port" (ordinal, case-sensitive). Symbols are read inside a read-only transaction.
        /// </summary>
        private void CreatePortList(SelectionType selType, bool isQuantity, bool UserCancelled)
        {
            IsGroupIdentical = isQuantity;
            // Read Data From Settings File
            ReadPortListSettings();
            var pDoc = ACADApp.DocumentManager.MdiActiveDocument;
            var pDB = pDoc.Database;
            // Shows the status label, and Refresh paints it at once because the loop below blocks
            // the UI thread.
            lblStatus.Visible = true;
            this.Refresh();
            using (var trans = pDB.TransactionManager.StartTransaction())
            {
                try
                {
                    var bt = (BlockTable)trans.GetObject(pDB.BlockTableId, OpenMode.ForRead);
                    var btr = (BlockTableRecord)trans.GetObject(bt[BlockTableRecord.ModelSpace], OpenMode.ForRead);
                    // Each id is opened as an Entity; rows are inserted into portListTable in
                    // sorted position by ReadSymbolData.
                    foreach (ObjectId symbolId in this.SelectedSymbolsId)
                    {
                        var pEntity = (Entity)trans.GetObject(symbolId, OpenMode.ForRead);
                        if (this.oSymbolProperty.IsValidSymbol(pEntity) && this.oSymbolProperty.GetComponentType(pEntity).Contains("Port"))
                        {
                            ReadSymbolData(pEntity);
                        }
                    }

                    // Nothing was opened for write, so committing only ends the transaction.
                    trans.Commit();
                }
                catch (Autodesk.AutoCAD.Runtime.Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    trans.Abort();
                    ProjectData.ClearProjectError();
                }
            }
        }

        /// <summary>
        /// Looks up the format whose trimmed name equals the combo text and rebuilds portListTable
        /// and AlignmentHashTable from its columns. For example, format columns ItemID, Type and a
        /// column with a blank InternalName, with grouping on, give table columns ItemID, Type,
        /// DublicateStatus, Name. The blank one gets no table column, alignment entry or width.
        /// </summary>
        private void ReadPortListSettings()
        {
            DataColumn oDataColumn;
            var oSettings = new Settings();
            oSettings = CUtility.ReadData(ACADApp.DocumentManager.MdiActiveDocument);
            string formatName = this.cmbFormats.Text;
            var formats = this.oPortList.Lists["PortsList"].Format;
            int i;
            int loopTo = Information.UBound(formats);
            for (i = 0; i <= loopTo; i++)
            {
                // Binary, case-sensitive comparison after trimming both names.
                if (Operators.CompareString(formats[i].Name.Trim(), formatName.Trim(), false) == 0)
                {
                    {
                        this.selectedColumns = formats[i].Columns;
                        this.CurrentFormat = formats[i];
                    }

                    break;
                }
            }

            // When no name matches on the first run, the first format's columns are used while
            // CurrentFormat keeps the value LoadFormats gave it.
            if (this.selectedColumns is null)
            {
                this.selectedColumns = formats[0].Columns;
            }

            // A new table on each call means Back followed by Next starts from an empty list.
            this.portListTable = new DataTable();
            oDataColumn = null;
            this.AlignmentHashTable = new System.Collections.Hashtable();
            int j;
            // oArrayofWidth is indexed by table column, as DrawPortsList reads it, so skipped
            // entries take no place in it.
            this.oArrayofWidth = new double[Information.UBound(selectedColumns) + 1];
            int loopTo1 = Information.UBound(this.selectedColumns);
            for (j = 0; j <= loopTo1; j++)
            {
                // Format columns with an empty InternalName produce nothing in the table, the
                // alignment map or the width array.
                if (Operators.CompareString(this.selectedColumns[j].InternalName, string.Empty, false) != 0)
                {
                    // DataColumnCollection.Add throws DuplicateNameException if two format columns
                    // share an InternalName.
                    oDataColumn = this.portListTable.Columns.Add(this.selectedColumns[j].InternalName);
                    oDataColumn.Caption = this.selectedColumns[j].Name;
                    // The key is "Key" plus the column name upper-cased with the invariant
                    // culture, for example "KeyITEMID".
                    this.AlignmentHashTable.Add("Key" + oDataColumn.ColumnName.ToUpperInvariant(), this.selectedColumns[j].IntColAlignment);
                    // The width is converted to the drawing's unit system and stored at the new
                    // column's ordinal.
                    this.oArrayofWidth[oDataColumn.Ordinal] = this.selectedColumns[j].GetWidthinCurrentUnit(oSettings.DrawingUnit);
                    if (this.DrawingUnit == Settings.EnumDrawingLengthUnit.kMm)
                    {
                        this.oArrayofWidth[oDataColumn.Ordinal] = this.oArrayofWidth[oDataColumn.Ordinal];
                    }
                }

                oDataColumn = null;
            }

            // The status column is added only when grouping, and always just before Name, so it
            // sits at Count - 2.
            if (this.IsGroupIdentical)
            {
                oDataColumn = null;
                oDataColumn = this.portListTable.Columns.Add("DublicateStatus");
                oDataColumn.Caption = resManager.GetString("DublicateStatus");
            }

            oDataColumn = null;
            // Always the last column. ReadSymbolData stores the ObjectId here, and ButtNext_Click
            // hides it in the grid.
            oDataColumn = this.portListTable.Columns.Add("Name");
            oDataColumn.Caption = resManager.GetString("Name");
            oSettings = null;
        }

        /// <summary>
        /// Deserializes the list settings and fills the combo with every format name. The entry
        /// matching the trimmed default name is selected, or index 0 when none matches.
        /// </summary>
        private void LoadFormats()
        {
            string defaultFormat;
            int formatIndex = default;
            var serialiser = new XmlSerializer(typeof(ListSettings));
            string file = oUtility.ListsSettingsFile;
            var streamReader = new StreamReader(file);
            try
            {
                oPortList = (ListSettings)serialiser.Deserialize(streamReader);
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(resManager.GetString("NoPortListFormatExistsCreateAFormatBeforeRunningThisCommand"), MsgBoxStyle.OkOnly, this.Text);
                ProjectData.ClearProjectError();
                return;
            }

            // Without a "PortsList" entry, the same message is shown and the combo stays empty.
            if (oPortList.Lists["PortsList"] is null)
            {
                Interaction.MsgBox(resManager.GetString("NoPortListFormatExistsCreateAFormatBeforeRunningThisCommand"), MsgBoxStyle.OkOnly, this.Text);
                return;
            }

            defaultFormat = this.oPortList.Lists["PortsList"].DefaultFormat;
            var formats = this.oPortList.Lists["PortsList"].Format;
            int i;
            int loopTo = Information.UBound(formats);
            for (i = 0; i <= loopTo; i++)
            {
                cmbFormats.Items.Add(formats[i].Name);
                // Every name is added, but only the one equal to the default after trimming sets
                // formatIndex.
                if (Operators.CompareString(formats[i].Name.Trim(), defaultFormat.Trim(), false) == 0)
                {
                    formatIndex = i;
                    // CurrentFormat starts as the default format. ReadPortListSettings sets it to the
                    // format picked in the combo, which then drives headings, units, case, sorting
                    // and text size.
                    CurrentFormat = formats[i];
                }
            }

            // Ensures the grid and outputs have a format even when the default name is absent.
            if (CurrentFormat is null)
            {
                CurrentFormat = formats[0];
            }

            // Selecting the item sets the combo text that ReadPortListSettings matches against.
            cmbFormats.SelectedIndex = formatIndex;
        }

        /// <summary>
        /// Reads one port symbol into a new row of portListTable, then inserts the row in sorted
        /// position by the first table column.
        /// </summary>
        private void ReadSymbolData(Entity Symbol)
        {
            var port = new Port();
            // ReadData takes an object by reference, so the port is passed boxed and cast back;
            // the instance may be replaced.
            object portData = port;
            this.oSymbolProperty.ReadData(Symbol, ref portData);
            port = (Port)portData;
            DataRow oNewRow;
            bool IsBefore = false;
            int i, j, rCount;
            if (this.portListTable is object)
            {
                oNewRow = this.portListTable.NewRow();
                int loopTo = checked(this.portListTable.Columns.Count - 1);
                for (j = 0; j <= loopTo; j++)
                {
                    // The column named ITEMID in any letter case takes the symbol's item id. Other
                    // columns take a model property of the same name first, else a design
                    // property. A column matching neither stays DBNull, which later shows as
                    // blank.
                    if (Operators.CompareString(this.portListTable.Columns[j].ColumnName.ToUpperInvariant(), "ITEMID", false) == 0)
                    {
                        oNewRow[j] = port.Symbol.ItemID.Value;
                    }
                    else if (port.ModelData.get_PropertyExists(this.portListTable.Columns[j].ColumnName))
                    {
                        oNewRow[j] = port.ModelData[this.portListTable.Columns[j].ColumnName].Value;
                    }
                    else if (port.DesignData.get_PropertyExists(this.portListTable.Columns[j].ColumnName))
                    {
                        oNewRow[j] = port.DesignData[this.portListTable.Columns[j].ColumnName].Value;
                    }
                }

                if (this.IsGroupIdentical)
                {
                    // Marks the row as not yet merged; RemoveDublicateRows clears this flag on
                    // rows it folds into another.
                    oNewRow[checked(this.portListTable.Columns.Count - 2)] = true;
                }

                oNewRow[checked(this.portListTable.Columns.Count - 1)] = Symbol.ObjectId;
                // Insertion sort by the first table column's text. That is the first format column
                // with an InternalName, not necessarily the item id.
                rCount = this.portListTable.Rows.Count;
                if (rCount > 0)
                {
                    int loopTo1 = checked(this.portListTable.Rows.Count - 1);
                    for (i = 0; i <= loopTo1; i++)
                    {
                        // Binary string comparison: the new row goes before the first existing row
                        // that sorts after it. For example, existing "A1" and "B1" with new "A5":
                        // "B1" is greater at index 1, giving A1, A5, B1. A new value equal to
                        // existing ones goes after them.
                        if (Operators.CompareString(this.portListTable.Rows[i][0].ToString(), oNewRow[0].ToString(), false) > 0)
                        {
                            // Both branches insert at index i; the else case is i equal to 0.
                            if (i > 0)
                            {
                                this.portListTable.Rows.InsertAt(oNewRow, i);
                            }
                            else
                            {
                                this.portListTable.Rows.InsertAt(oNewRow, 0);
                            }

                            IsBefore = true;
                            break;
                        }
                    }

                    // No existing row sorts after the new one, so it is appended at the end.
                    if (!IsBefore)
                    {
                        this.portListTable.Rows.InsertAt(oNewRow, rCount);
                    }
                }
                else
                {
                    // First row of an empty table.
                    this.portListTable.Rows.InsertAt(oNewRow, rCount);
                }
            }
        }

        /// <summary>
        /// Scans rows after position by the first column's text. When lessthan is true, it returns
        /// one past the first row whose value is smaller. Otherwise it returns one before the first
        /// row whose value is larger. It returns 1 when no row qualifies. For example, with rows A,
        /// C, E, value D, lessthan false and position 0, E at index 2 is larger, so it returns 1.
        /// </summary>
        private int FindPosition(string value, bool lessthan, int position)
        {
            int i;
            int loopTo = checked(this.portListTable.Rows.Count - 1);
            for (i = checked(position + 1); i <= loopTo; i++)
            {
                if (lessthan)
                {
                    if (Operators.CompareString(this.portListTable.Rows[i][0].ToString(), value, false) < 0)
                    {
                        return checked(i + 1);
                    }
                }
                else if (Operators.CompareString(this.portListTable.Rows[i][0].ToString(), value, false) > 0)
                {
                    return checked(i - 1);
                }
            }

            return 1;
        }

        /// <summary>
        /// Merges rows that match on every data column except the first. Each merged row's
        /// first-column text is appended to the kept row, then merged rows and the status column
        /// are removed. For example, rows (P1, A, X) and (P2, A, X) become one row (P1, P2, A, X).
        /// </summary>
        private void RemoveDublicateRows()
        {
            bool IsIdentical;
            int i, j, k, l;
            if (this.portListTable is null)
                return;
            int loopTo = checked(this.portListTable.Rows.Count - 1);
            for (i = 0; i <= loopTo; i++)
            {
                int loopTo1 = checked(this.portListTable.Rows.Count - 1);
                // Only rows after i that still carry the true flag are candidates, so a row is
                // merged into at most one earlier row.
                for (j = checked(i + 1); j <= loopTo1; j++)
                {
                    if (Operators.ConditionalCompareObjectEqual(this.portListTable.Rows[j][checked(this.portListTable.Columns.Count - 2)], true, false))
                    {
                        IsIdentical = true;
                        int loopTo2 = checked(this.portListTable.Columns.Count - 3);
                        // Compares columns 1 through Count - 3, which skips the first column and
                        // the status and Name columns at the end.
                        for (k = 1; k <= loopTo2; k++)
                        {
                            if (Operators.CompareString(this.portListTable.Rows[i][k].ToString(), this.portListTable.Rows[j][k].ToString(), false) != 0)
                            {
                                IsIdentical = false;
                                break;
                            }
                            else if (Operators.CompareString(this.portListTable.Rows[i][k].ToString(), string.Empty, false) == 0)
                            {
                                // A blank value in a compared column stops the match, so rows with
                                // empty fields are never merged.
                                IsIdentical = false;
                                break;
                            }
                        }

                        if (IsIdentical)
                        {
                            this.portListTable.Rows[j][checked(this.portListTable.Columns.Count - 2)] = false;
                            // Only the kept row's first column grows; its Name column keeps the
                            // first row's ObjectId.
                            this.portListTable.Rows[i][0] = this.portListTable.Rows[i][0] + ", " + this.portListTable.Rows[j][0];
                        }
                    }
                }
            }

            // Removal runs from the last row backwards so RemoveAt does not shift rows not yet
            // visited.
            for (l = checked(this.portListTable.Rows.Count - 1); l >= 0; l = checked(l + -1))
            {
                if (Operators.ConditionalCompareObjectEqual(this.portListTable.Rows[l][checked(this.portListTable.Columns.Count - 2)], false, false))
                {
                    this.portListTable.Rows.RemoveAt(l);
                }
            }

            // Dropping the status column leaves Name as the last column, which the grid hides.
            this.portListTable.Columns.RemoveAt(checked(this.portListTable.Columns.Count - 2));
        }

        /// <summary>
        /// Turns the chosen format and selection into the grid page. It validates the combo, builds
        /// and optionally groups the table, and creates grid columns with unit, alignment and case
        /// rules. It then copies the values, sorts by the first column and switches the form to the
        /// bottom panel.
        /// </summary>
        private void ButtNext_Click(object sender, EventArgs e)
        {
            if (Operators.CompareString(this.cmbFormats.Text, string.Empty, false) == 0)
            {
                Interaction.MsgBox(resManager.GetString("SelectPortsListFormat"), MsgBoxStyle.OkOnly, this.Text);
                return;
            }

            // Buttons are disabled while the list is built. The three DoEvents calls let the
            // disabled state and status label repaint before the blocking work.
            this.ButtNext.Enabled = false;
            this.ButtTopCancel.Enabled = false;
            Application.DoEvents();
            Application.DoEvents();
            Application.DoEvents();
            ExternalPortData oExtPortData;
            string fieldUnit;
            int unitCategoryId;
            string unitInternalName;
            HyDrawUnits oHyDrawUnits;
            HyDrawUnits.Units units;
            Settings oSettings;
            CreatePortList(FPortList.SelectionType.ActivePage, this.ChkQuantity.Checked, false);
            // Restores the first page's buttons and label if no table was created.
            if (portListTable is null)
            {
                this.ButtNext.Enabled = true;
                this.lblStatus.Visible = false;
                this.ButtTopCancel.Enabled = true;
                return;
            }

            if (this.IsGroupIdentical)
            {
                RemoveDublicateRows();
            }

            // An empty result, including when every symbol was filtered out, shows a message and
            // leaves the user on the first page.
            if (this.portListTable.Rows.Count == 0)
            {
                Interaction.MsgBox(resManager.GetString("ThereIsNoPortsInTheSpecifiedSelection"), MsgBoxStyle.OkOnly, this.Text);
                this.ButtNext.Enabled = true;
                this.lblStatus.Visible = false;
                this.ButtTopCancel.Enabled = true;
                return;
            }

            oExtPortData = new ExternalPortData();
            // Grid columns are rebuilt each time, so a second Next after Back reflects the newly
            // chosen format.
            this.DataGridPortList.Columns.Clear();
            oSettings = new Settings();
            oSettings = CUtility.ReadData(ACADApp.DocumentManager.MdiActiveDocument);
            oHyDrawUnits = new HyDrawUnits(ACADApp.DocumentManager.MdiActiveDocument, false);
            units = oHyDrawUnits.Categories;
            int i;
            Columns[] formatColumns;
            int j, k, l;
            int loopTo = checked(portListTable.Columns.Count - 1);
            for (i = 0; i <= loopTo; i++)
            {
                fieldUnit = string.Empty;
                unitInternalName = string.Empty;
                // The unit category is looked up as a model property first and, when that gives 0,
                // as a design property. Only a category that exists in the drawing's units yields
                // a unit.
                unitCategoryId = oExtPortData.GetPropertyUnitCategoryID(this.portListTable.Columns[i].ColumnName);
                if (unitCategoryId == 0)
                {
                    unitCategoryId = oExtPortData.GetDesignPropertyUnitCategoryID(this.portListTable.Columns[i].ColumnName);
                }

                if (unitCategoryId > 0 && oHyDrawUnits.Categories.get_UnitCategoryExistByID(unitCategoryId))
                {
                    // Imperial drawings use the category's primary imperial unit and others the
                    // primary metric unit. The unit's display name becomes fieldUnit.
                    if (oSettings.DrawingUnit == Settings.EnumUnitType.kImperial)
                    {
                        unitInternalName = units.get_UnitCategory(unitCategoryId).PrimaryUnitImperial;
                    }
                    else
                    {
                        unitInternalName = units.get_UnitCategory(unitCategoryId).PrimaryUnitMetric;
                    }
                }

                if (Operators.CompareString(unitInternalName, string.Empty, false) != 0)
                {
                    fieldUnit = units.get_UnitCategory(unitCategoryId).get_UnitByInternalName(unitInternalName).DisplayName;
                }

                // After Columns.Clear the grid has exactly i columns here, so each pass adds one
                // named after the table column with its caption as header.
                if (this.DataGridPortList.Columns.Count < checked(i + 1))
                {
                    this.DataGridPortList.Columns.Add(this.portListTable.Columns[i].ColumnName, this.portListTable.Columns[i].Caption);
                }
                else
                {
                    this.DataGridPortList.Columns[i].HeaderText = this.portListTable.Columns[i].Caption;
                }

                // Each grid column is at least 120 pixels wide, whatever the fill mode gives it.
                this.DataGridPortList.Columns[i].MinimumWidth = 120;
                formatColumns = this.CurrentFormat.Columns;
                int loopTo1 = Information.UBound(formatColumns);
                // Alignment comes from the CurrentFormat column with the same internal name: 0 is
                // left, 1 is centre, anything else is right. The header cell follows the data.
                for (j = 0; j <= loopTo1; j++)
                {
                    if (Operators.CompareString(formatColumns[j].InternalName, this.DataGridPortList.Columns[i].Name, false) == 0)
                    {
                        if (Conversions.ToDouble(formatColumns[j].IntColAlignment) == 0d)
                        {
                            this.DataGridPortList.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            this.DataGridPortList.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft;
                        }
                        else if (Conversions.ToDouble(formatColumns[j].IntColAlignment) == 1d)
                        {
                            this.DataGridPortList.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            this.DataGridPortList.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                        }
                        else
                        {
                            this.DataGridPortList.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                            this.DataGridPortList.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight;
                        }
                    }
                }

                // With HeaderUnit, the unit goes into the header, for example "Length(mm)".
                // Otherwise it is kept in the column Tag and appended to each value later, for
                // example "25 (mm)".
                if (Operators.CompareString(fieldUnit, string.Empty, false) != 0)
                {
                    if (this.CurrentFormat.HeaderUnit)
                    {
                        this.DataGridPortList.Columns[i].HeaderText = this.DataGridPortList.Columns[i].HeaderText + "(" + fieldUnit.Trim() + ")";
                    }
                    else
                    {
                        this.DataGridPortList.Columns[i].Tag = fieldUnit.Trim();
                    }
                }

                // Upper-casing happens after the unit is appended, so the unit in the header is
                // upper-cased too.
                if (this.CurrentFormat.UpperCase)
                {
                    this.DataGridPortList.Columns[i].HeaderText = this.DataGridPortList.Columns[i].HeaderText.ToUpperInvariant();
                }

                // Header clicks do not re-sort, so the order comes only from the sort routines and
                // the Up and Down buttons.
                this.DataGridPortList.Columns[i].SortMode = DataGridViewColumnSortMode.NotSortable;
            }

            oExtPortData.Dispose();
            oExtPortData = null;
            oHyDrawUnits = null;
            units = null;
            this.DataGridPortList.Rows.Clear();
            // Cells are filled from portListTable row by row. Values whose text is empty,
            // including DBNull, leave the cell as null.
            int loopTo2 = checked(this.portListTable.Rows.Count - 1);
            for (k = 0; k <= loopTo2; k++)
            {
                this.DataGridPortList.Rows.Add();
                int loopTo3 = checked(this.portListTable.Columns.Count - 1);
                for (l = 0; l <= loopTo3; l++)
                {
                    if (Operators.CompareString(this.portListTable.Rows[k][l].ToString(), string.Empty, false) != 0)
                    {
                        if (this.CurrentFormat.UpperCase)
                        {
                            // True when units are not in headers and the column's Tag holds a
                            // unit. The value then gets " (unit)" appended, upper-cased along with
                            // it when the format asks for upper case.
                            if (Conversions.ToBoolean(Operators.AndObject(!this.CurrentFormat.HeaderUnit, Operators.OrObject(Operators.CompareObjectNotEqual(this.DataGridPortList.Columns[l].Tag, (object)null, false), Operators.CompareObjectNotEqual(this.DataGridPortList.Columns[l].Tag, string.Empty, false)))))
                            {
                                this.DataGridPortList.Rows[k].Cells[l].Value = this.portListTable.Rows[k][l].ToString().ToUpperInvariant() + " (" + this.DataGridPortList.Columns[l].Tag.ToString().ToUpperInvariant() + ")";
                            }
                            else
                            {
                                this.DataGridPortList.Rows[k].Cells[l].Value = this.portListTable.Rows[k][l].ToString().ToUpperInvariant();
                            }
                        }
                        else if (Conversions.ToBoolean(Operators.AndObject(!this.CurrentFormat.HeaderUnit, Operators.OrObject(Operators.CompareObjectNotEqual(this.DataGridPortList.Columns[l].Tag, (object)null, false), Operators.CompareObjectNotEqual(this.DataGridPortList.Columns[l].Tag, string.Empty, false)))))
                        {
                            this.DataGridPortList.Rows[k].Cells[l].Value = this.portListTable.Rows[k][l].ToString() + " (" + this.DataGridPortList.Columns[l].Tag + ")";
                        }
                        else
                        {
                            this.DataGridPortList.Rows[k].Cells[l].Value = this.portListTable.Rows[k][l].ToString();
                        }
                    }
                }
            }

            // The last column holds the symbol ObjectId and is hidden. DrawPortsList and the
            // export stop one column short of it.
            this.DataGridPortList.Columns[checked(this.DataGridPortList.Columns.Count - 1)].Visible = false;
            if (this.DataGridPortList.RowCount > 0)
            {
                // Insert and Export are enabled because at least one row reached the grid.
                this.ButtInsert.Enabled = true;
                this.ButtExporttoExcel.Enabled = true;
            }

            try
            {
                // Clears any initial selection of the first row. Only AutoCAD exceptions are
                // caught here.
                this.DataGridPortList.Rows[0].Selected = false;
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }

            // The grid is sorted by its first column using the natural ordering of
            // IsItemIDGreaterInPosition. That replaces the binary order ReadSymbolData produced.
            if (this.CurrentFormat.Ascending)
            {
                SortRowsItemIDAscending();
            }
            else
            {
                SortRowsItemIDDescending();
            }

            PanelBottom.Visible = true;
            PanelTop.Visible = false;
            PanelTop.Dock = DockStyle.None;
            // The list page is 530 pixels wide scaled for DPI. Its height is the bottom panel plus
            // 40 scaled pixels, and Enter and Esc now map to Insert and the list page's Cancel.
            this.Width = (int)Math.Round(ChangeDimValueAccordingToDPI(530d, this));
            this.Height = (int)Math.Round(PanelBottom.Height + ChangeDimValueAccordingToDPI(40d, this));
            PanelBottom.Dock = DockStyle.Top;
            this.AcceptButton = ButtInsert;
            this.CancelButton = ButtCancel;
            this.lblStatus.Visible = false;
        }

        /// <summary>
        /// Exchange sort on the grid rows by the first column. For each pair i &lt; j it swaps the
        /// full rows when row i sorts after row j, so n rows take n(n-1)/2 comparisons. Swapping
        /// moves every cell, including the hidden ObjectId column.
        /// </summary>
        public void SortRowsItemIDAscending()
        {
            int i;
            string firstValue, secondValue;
            int j;
            string firstvalue1;
            var totalRows = this.DataGridPortList.RowCount;
            int loopTo = checked(totalRows - 1);
            for (i = 0; i <= loopTo; i++)
            {
                int loopTo1 = checked(totalRows - 1);
                for (j = checked(i + 1); j <= loopTo1; j++)
                {
                    try
                    {
                        // A null cell value throws on ToString, and it is treated as an empty
                        // string.
                        firstValue = this.DataGridPortList.Rows[i].Cells[0].Value.ToString();
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        firstValue = string.Empty;
                        ProjectData.ClearProjectError();
                    }

                    try
                    {
                        secondValue = this.DataGridPortList.Rows[j].Cells[0].Value.ToString();
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        secondValue = string.Empty;
                        ProjectData.ClearProjectError();
                    }

                    if (IsItemIDGreaterInPosition(firstValue, secondValue))
                    {
                        firstvalue1 = string.Empty;
                        int loopTo2 = checked(this.DataGridPortList.Columns.Count - 1);
                        for (int k = 0, loopTo3 = loopTo2; k <= loopTo3; k++)
                        {
                            // Null cells are carried across as empty strings; other values are
                            // carried as their ToString text.
                            if (this.DataGridPortList.Rows[i].Cells[k].Value is object)
                            {
                                firstvalue1 = this.DataGridPortList.Rows[i].Cells[k].Value.ToString();
                            }
                            else
                            {
                                firstvalue1 = string.Empty;
                            }

                            this.DataGridPortList.Rows[i].Cells[k].Value = this.DataGridPortList.Rows[j].Cells[k].Value;
                            this.DataGridPortList.Rows[j].Cells[k].Value = firstvalue1;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Orders two strings by sorting them with CustomComparator and checking which comes first.
        /// It returns true only when the second argument sorts ahead of the first. Equal strings
        /// return false, so the ascending sort leaves them in place.
        /// </summary>
        public bool IsItemIDGreaterInPosition(string StringToComapre, string StringComapreWith)
        {
            bool IsFirstGreater = false;
            var sortString = new string[2] { StringToComapre, StringComapreWith };
            Array.Sort(sortString, new CustomComparator());
            if (Operators.CompareString(sortString[0], StringToComapre, false) == 0)
            {
                IsFirstGreater = false;
            }
            else
            {
                IsFirstGreater = true;
            }

            return IsFirstGreater;
        }

        /// <summary>
        /// Same exchange sort, but it swaps whenever row i does not sort after row j. Larger values
        /// rise to the top, and equal rows are swapped as well.
        /// </summary>
        public void SortRowsItemIDDescending()
        {
            int i;
            string firstValue, secondValue;
            int j;
            string firstvalue1;
            var totalRows = this.DataGridPortList.RowCount;
            int loopTo = checked(totalRows - 1);
            for (i = 0; i <= loopTo; i++)
            {
                int loopTo1 = checked(totalRows - 1);
                for (j = checked(i + 1); j <= loopTo1; j++)
                {
                    try
                    {
                        firstValue = this.DataGridPortList.Rows[i].Cells[0].Value.ToString();
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        firstValue = string.Empty;
                        ProjectData.ClearProjectError();
                    }

                    try
                    {
                        secondValue = this.DataGridPortList.Rows[j].Cells[0].Value.ToString();
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        secondValue = string.Empty;
                        ProjectData.ClearProjectError();
                    }

                    if (!IsItemIDGreaterInPosition(firstValue, secondValue))
                    {
                        firstvalue1 = string.Empty;
                        int loopTo2 = checked(this.DataGridPortList.Columns.Count - 1);
                        for (int k = 0, loopTo3 = loopTo2; k <= loopTo3; k++)
                        {
                            if (this.DataGridPortList.Rows[i].Cells[k].Value is object)
                            {
                                firstvalue1 = this.DataGridPortList.Rows[i].Cells[k].Value.ToString();
                            }
                            else
                            {
                                firstvalue1 = string.Empty;
                            }

                            this.DataGridPortList.Rows[i].Cells[k].Value = this.DataGridPortList.Rows[j].Cells[k].Value;
                            this.DataGridPortList.Rows[j].Cells[k].Value = firstvalue1;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Compares two ids by their split parts, with TextPart2 and NumberPart2 belonging to the
        /// first argument. Numeric leading parts compare as numbers, and text leading parts compare
        /// case-insensitively. A tie falls to the second parts, numerically by absolute value when
        /// both parse. Mixed numeric and text leading parts compare the whole strings
        /// case-insensitively. For example, "P2" against "P10" compares 2 with 10 and returns
        /// false.
        /// </summary>
        private bool IsGreaterInPosition(string StringToComapre, string StringComapreWith)
        {
            bool IsGreaterInPositionRet = default;
            string TextPart, NumberPart;
            string TextPart2 = string.Empty, NumberPart2 = string.Empty;
            TextPart = string.Empty;
            NumberPart = string.Empty;
            SplitToTextAndNumberPart(StringToComapre, ref TextPart2, ref NumberPart2);
            SplitToTextAndNumberPart(StringComapreWith, ref TextPart, ref NumberPart);
            // A second part starting with a dot loses it. For example, "12.AB" splits into "12"
            // and ".AB", which becomes "AB".
            if (Operators.CompareString(NumberPart2, "", false) != 0 && NumberPart2.Trim()[0] == '.')
            {
                NumberPart2 = NumberPart2.Substring(1);
            }

            if (Operators.CompareString(NumberPart, "", false) != 0 && NumberPart.Trim()[0] == '.')
            {
                NumberPart = NumberPart.Substring(1);
            }

            if (IsNumeric(TextPart2) & IsNumeric(TextPart))
            {
                if (Conversions.ToDouble(TextPart2) > Conversions.ToDouble(TextPart))
                {
                    return true;
                }
                else if (Conversions.ToDouble(TextPart2) < Conversions.ToDouble(TextPart))
                {
                    return false;
                }
                else if (Conversions.ToDouble(TextPart2) == Conversions.ToDouble(TextPart))
                {
                    if (IsNumeric(NumberPart2) & IsNumeric(NumberPart))
                    {
                        // Math.Abs is applied because the split can produce signed parts, such as
                        // "-5" from "AB-5".
                        if (Math.Abs(Conversions.ToDouble(NumberPart2)) > Math.Abs(Conversions.ToDouble(NumberPart)))
                        {
                            return true;
                        }
                        else
                        {
                            return false;
                        }
                    }
                    else if (Operators.CompareString(Strings.UCase(NumberPart2), Strings.UCase(NumberPart), false) > 0)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            // First number is alphabet
            else if (!IsNumeric(TextPart2) & !IsNumeric(TextPart))
            {
                if (Operators.CompareString(Strings.UCase(TextPart2), Strings.UCase(TextPart), false) > 0)
                {
                    return true;
                }
                else if (Operators.CompareString(Strings.UCase(TextPart2), Strings.UCase(TextPart), false) < 0)
                {
                    return false;
                }
                else if (Operators.CompareString(Strings.UCase(TextPart2), Strings.UCase(TextPart), false) == 0)
                {
                    if (IsNumeric(NumberPart2) & IsNumeric(NumberPart))
                    {
                        if (Math.Abs(Conversions.ToDouble(NumberPart2)) > Math.Abs(Conversions.ToDouble(NumberPart)))
                        {
                            return true;
                        }
                        else if (Math.Abs(Conversions.ToDouble(NumberPart2)) < Math.Abs(Conversions.ToDouble(NumberPart)))
                        {
                            return false;
                        }
                        else
                        {
                            // When both numbers are equal in value, the third characters decide.
                            // For example, "A01" against "A001" compares '1' with '0' and returns
                            // true.
                            var chrArrToSplit = StringToComapre.ToCharArray();
                            var chrArrToSplitWith = StringComapreWith.ToCharArray();
                            if (IsNumeric(Conversions.ToString(chrArrToSplit[2])) & IsNumeric(Conversions.ToString(chrArrToSplitWith[2])))
                            {
                                if (Math.Abs(Conversions.ToDouble(Conversions.ToString(chrArrToSplit[2]))) > Math.Abs(Conversions.ToDouble(Conversions.ToString(chrArrToSplitWith[2]))))
                                {
                                    return true;
                                }
                                else
                                {
                                    return false;
                                }
                            }
                            else if (Strings.UCase(chrArrToSplit[2]) > Strings.UCase(chrArrToSplitWith[2]))
                            {
                                return true;
                            }
                            else
                            {
                                return false;
                            }
                        }
                    }
                    else if (Operators.CompareString(Strings.UCase(NumberPart2), Strings.UCase(NumberPart), false) > 0)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            else if (Operators.CompareString(Strings.UCase(StringToComapre), Strings.UCase(StringComapreWith), false) > 0)
            {
                return true;
            }
            else
            {
                return false;
            }

            return IsGreaterInPositionRet;
        }

        /// <summary>
        /// Splits a trimmed id into a leading and trailing part around an integer. A whole integer
        /// goes entirely to FirstPart. A leading integer takes the longest prefix that parses, so
        /// "12AB" gives "12" and "AB". A trailing integer takes the longest suffix that parses, so
        /// "PORT15" gives "PORT" and "15". Otherwise it returns only the first two characters, so
        /// "ABC" gives "A" and "B".
        /// </summary>
        public void SplitToTextAndNumberPart(string TextToSplit, ref string FirstPart, ref string SecondPart)
        {
            int i;
            FirstPart = "";
            SecondPart = "";
            TextToSplit = Strings.Trim(TextToSplit);
            int charCount = Strings.Len(TextToSplit);
            char[] chrArray;
            if (IsNumeric(TextToSplit))
            {
                FirstPart = TextToSplit;
            }
            else if (IsNumeric(Strings.Left(TextToSplit, 1)))
            {
                int loopTo = charCount;
                // The loop keeps overwriting the parts on every length that parses, so the last
                // and longest parsing prefix wins. Digit runs beyond the int range stop parsing.
                for (i = 1; i <= loopTo; i++)
                {
                    if (IsNumeric(Strings.Left(TextToSplit, i)))
                    {
                        FirstPart = Strings.Left(TextToSplit, i);
                        SecondPart = Strings.Right(TextToSplit, checked(charCount - i));
                    }
                }
            }
            else if (IsNumeric(Strings.Right(TextToSplit, 1)))
            {
                int loopTo1 = charCount;
                for (i = 1; i <= loopTo1; i++)
                {
                    if (IsNumeric(Strings.Right(TextToSplit, i)))
                    {
                        SecondPart = Strings.Right(TextToSplit, i);
                        FirstPart = Strings.Left(TextToSplit, checked(charCount - i));
                    }
                }
            }
            else
            {
                chrArray = TextToSplit.ToCharArray();
                FirstPart = Strings.Left(TextToSplit, 1);
                if (charCount > 1)
                {
                    SecondPart = Conversions.ToString(chrArray[1]);
                }
            }
        }

        /// <summary>
        /// True only when int.TryParse accepts the text in the current culture, so "1.5", an empty
        /// string and null are not numeric, while a leading sign is.
        /// </summary>
        private bool IsNumeric(string Val)
        {
            bool IsNumeric = default;
            try
            {
                if (int.TryParse(Val, out int i))
                    return true;
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }

            return IsNumeric;
        }

        /// <summary>
        /// Returns to the first page with its buttons re-enabled and Enter and Esc remapped. The
        /// table and grid are rebuilt on the next Next.
        /// </summary>
        private void ButtBack_Click(object sender, EventArgs e)
        {
            PanelBottom.Visible = false;
            PanelBottom.Dock = DockStyle.None;
            PanelTop.Visible = true;
            this.Width = (int)Math.Round(PanelTop.Width + ChangeDimValueAccordingToDPI(15d, this));
            this.Height = (int)Math.Round(PanelTop.Height + ChangeDimValueAccordingToDPI(30d, this));
            PanelTop.Dock = DockStyle.Top;
            this.ButtNext.Enabled = true;
            this.ButtTopCancel.Enabled = true;
            this.AcceptButton = ButtNext;
            this.CancelButton = ButtTopCancel;
            this.lblStatus.Visible = false;
        }

        /// <summary>
        /// Disposing the form triggers FPortList_Disposed, which clears the single-instance
        /// reference. The Cancel button shown while inserting is wired to this same handler.
        /// </summary>
        private void ButtCancel_Click(object sender, EventArgs e)
        {
            this.Dispose();
        }

        /// <summary>
        /// Hides the form and calls DrawPortsList repeatedly, one drawing table per picked
        /// rectangle, until every grid row is written or a prompt is cancelled. For example, 30
        /// rows with rectangles holding 12 each take three tables, and noOfRowsCreated goes 0, 12,
        /// 24, 30.
        /// </summary>
        private void ButtInsert_Click(object sender, EventArgs e)
        {
            PanelBottom.Visible = false;
            this.Hide();
            this.noOfRowsCreated = 0;
            bool UserCancelled= false;
            while (noOfRowsCreated < DataGridPortList.RowCount & UserCancelled == false)
            {
                DrawPortsList(ref UserCancelled);
            }

            this.Close();
        }

        /// <summary>
        /// Returns null while an instance exists, so callers must check for null before showing it.
        /// </summary>
        public static FPortList GetInstance(ObjectIdCollection SymbolsId)
        {
            if (myInstance is null)
            {
                myInstance = new FPortList(SymbolsId);
                return myInstance;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Removes only from the grid. Deleted rows therefore drop out of inserted tables and the
        /// export, while portListTable keeps them until the next rebuild.
        /// </summary>
        private void ButtDelete_Click(object sender, EventArgs e)
        {
            if (this.DataGridPortList.SelectedRows.Count == 0)
                return;
            if (Interaction.MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedItem"), MsgBoxStyle.YesNo | MsgBoxStyle.Critical | MsgBoxStyle.Question, this.Text) == MsgBoxResult.Yes)
            {
                this.DataGridPortList.Rows.RemoveAt(this.DataGridPortList.SelectedRows[0].Index);
            }

            // With no rows left, Insert, Delete and Export are disabled.
            if (this.DataGridPortList.RowCount == 0)
            {
                this.ButtInsert.Enabled = false;
                this.ButtDelete.Enabled = false;
                this.ButtExporttoExcel.Enabled = false;
            }
        }

        /// <summary>
        /// Swaps every cell of the selected row with the row above, then moves the selection up.
        /// SelectionChanged disables this button on the first row. If nothing is selected, the
        /// current row is selected first.
        /// </summary>
        private void ButtUp_Click(object sender, EventArgs e)
        {
            if (this.DataGridPortList.SelectedRows.Count == 0)
            {
                this.DataGridPortList.CurrentRow.Selected = true;
            }

            string valueOf1;
            var inx = this.DataGridPortList.SelectedRows[0].Index;
            int i;
            int loopTo = checked(this.DataGridPortList.Columns.Count - 1);
            for (i = 0; i <= loopTo; i++)
            {
                // Values are carried as strings through Conversions.ToString.
                valueOf1 = Conversions.ToString(this.DataGridPortList.Rows[inx].Cells[i].Value);
                this.DataGridPortList.Rows[inx].Cells[i].Value = this.DataGridPortList.Rows[checked(inx - 1)].Cells[i].Value;
                this.DataGridPortList.Rows[checked(inx - 1)].Cells[i].Value = valueOf1;
            }

            this.DataGridPortList.Rows[inx].Selected = false;
            this.DataGridPortList.Rows[checked(inx - 1)].Selected = true;
        }

        /// <summary>
        /// Swaps the selected row with the one below and moves the selection down. It does nothing
        /// on the last row.
        /// </summary>
        private void ButtDown_Click(object sender, EventArgs e)
        {
            if (this.DataGridPortList.SelectedRows.Count == 0)
            {
                this.DataGridPortList.CurrentRow.Selected = true;
            }

            string valueOf1;
            var inx = this.DataGridPortList.SelectedRows[0].Index;
            if (inx >= checked(this.DataGridPortList.Rows.Count - 1))
                return;
            int i;
            int loopTo = checked(this.DataGridPortList.Columns.Count - 1);
            for (i = 0; i <= loopTo; i++)
            {
                valueOf1 = Conversions.ToString(this.DataGridPortList.Rows[inx].Cells[i].Value);
                this.DataGridPortList.Rows[inx].Cells[i].Value = this.DataGridPortList.Rows[checked(inx + 1)].Cells[i].Value;
                this.DataGridPortList.Rows[checked(inx + 1)].Cells[i].Value = valueOf1;
            }

            this.DataGridPortList.Rows[inx].Selected = false;
            this.DataGridPortList.Rows[checked(inx + 1)].Selected = true;
        }

        /// <summary>
        /// Closes the first page; this button also has DialogResult Cancel and is the form's
        /// CancelButton.
        /// </summary>
        private void buttCancelTop_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Up is enabled for any row but the first, Down for any row but the last, and Delete
        /// whenever a row is selected. With no selection the previous button states are kept.
        /// </summary>
        private void DataGridPortList_SelectionChanged(object sender, EventArgs e)
        {
            if (this.DataGridPortList.SelectedRows.Count == 0)
                return;
            if (this.DataGridPortList.SelectedRows[0].Index > 0)
            {
                this.ButtUp.Enabled = true;
            }
            else
            {
                this.ButtUp.Enabled = false;
            }

            if (this.DataGridPortList.SelectedRows[0].Index < checked(DataGridPortList.RowCount - 1))
            {
                this.ButtDown.Enabled = true;
            }
            else
            {
                this.ButtDown.Enabled = false;
            }

            this.ButtDelete.Enabled = true;
        }

        /// <summary>
        /// The checked option button gets a fixed highlight colour; when unchecked it goes back to
        /// the control colour with visual styles.
        /// </summary>
        private void RadSelect_CheckedChanged(object sender, EventArgs e)
        {
            if (this.RadSelect.Checked)
            {
                this.RadSelect.BackColor = ColorTranslator.FromOle(6936057);
            }
            else
            {
                this.RadSelect.BackColor = SystemColors.Control;
                this.RadSelect.UseVisualStyleBackColor = true;
            }
        }

        /// <summary>
        /// Same highlighting rule as RadSelect_CheckedChanged, for the active-drawing option.
        /// </summary>
        private void RadActivePage_CheckedChanged(object sender, EventArgs e)
        {
            if (this.RadActivePage.Checked)
            {
                this.RadActivePage.BackColor = ColorTranslator.FromOle(6936057);
            }
            else
            {
                this.RadActivePage.BackColor = SystemColors.Control;
                this.RadActivePage.UseVisualStyleBackColor = true;
            }
        }

        /// <summary>
        /// Reapplies the current text height to data, title and header rows of an existing style.
        /// It also sets every margin of the _DATA, _TITLE and _HEADER cell styles to 1.0 in
        /// millimetre drawings or 0.04 in inch drawings.
        /// </summary>
        private void UpdateTableStyleProperties(ref TableStyle acTableStyle)
        {
            acTableStyle.SetTextHeight(textHeight, (int)RowType.DataRow);
            acTableStyle.SetTextHeight(textHeight, (int)RowType.TitleRow);
            acTableStyle.SetTextHeight(textHeight, (int)RowType.HeaderRow);
            double cellMargin = 1.0d;
            if (DrawingUnit == Settings.EnumDrawingLengthUnit.kInch)
            {
                cellMargin = 0.04d;
            }

            acTableStyle.SetMargin(CellMargins.Top, cellMargin, "_DATA");
            acTableStyle.SetMargin(CellMargins.Bottom, cellMargin, "_DATA");
            acTableStyle.SetMargin(CellMargins.Left, cellMargin, "_DATA");
            acTableStyle.SetMargin(CellMargins.Right, cellMargin, "_DATA");
            acTableStyle.SetMargin(CellMargins.Top, cellMargin, "_TITLE");
            acTableStyle.SetMargin(CellMargins.Bottom, cellMargin, "_TITLE");
            acTableStyle.SetMargin(CellMargins.Left, cellMargin, "_TITLE");
            acTableStyle.SetMargin(CellMargins.Right, cellMargin, "_TITLE");
            acTableStyle.SetMargin(CellMargins.Top, cellMargin, "_HEADER");
            acTableStyle.SetMargin(CellMargins.Bottom, cellMargin, "_HEADER");
            acTableStyle.SetMargin(CellMargins.Left, cellMargin, "_HEADER");
            acTableStyle.SetMargin(CellMargins.Right, cellMargin, "_HEADER");
        }

        /// <summary>
        /// Sets the table text style object id to datarow, headerrow and titlerow.
        /// </summary>
        /// <param name="acDoc">The ac document.</param>
        /// <param name="acTrans">The ac trans.</param>
        /// <param name="acTableStyle">The ac table style.</param>
        private void SetTableTextStyle(Document acDoc, Transaction acTrans, TableStyle acTableStyle)
        {
            // The style's three cell styles are pointed at the drawing's "Standard" text style.
            ObjectId txtStyleId;

            // Open the Text style table for read
            var acTxtStyleTbl = (TextStyleTable)acTrans.GetObject(acDoc.Database.TextStyleTableId, OpenMode.ForRead);

            // Set the text style id
            txtStyleId = acTxtStyleTbl["Standard"];
            acTableStyle.SetTextStyle(txtStyleId, "_DATA");
            acTableStyle.SetTextStyle(txtStyleId, "_TITLE");
            acTableStyle.SetTextStyle(txtStyleId, "_HEADER");
        }

        /// <summary>
        /// Draws one AutoCAD table for the next batch of grid rows. It takes the text height from
        /// the format, asks for two corners, and uses the vertical distance between them as the
        /// height limit. It finds or creates the "HyDraw Ports List" table style, then fills
        /// headings and rows according to the format's Heading. Finally it sets alignment and adds
        /// the table to model space.
        /// </summary>
        private void DrawPortsList(ref bool UserCancelled)
        {
            var oSettings = new Settings();
            oSettings = CUtility.ReadData(ACADApp.DocumentManager.MdiActiveDocument);
            if (oSettings.DrawingUnit == Settings.EnumUnitType.kImperial)
            {
                textHeight = CurrentFormat.TextSizeInch;
                DrawingUnit = Settings.EnumDrawingLengthUnit.kInch;
            }
            else
            {
                textHeight = CurrentFormat.TextSizeMM;
                DrawingUnit = Settings.EnumDrawingLengthUnit.kMm;
            }

            var doc = ACADApp.DocumentManager.MdiActiveDocument;
            var edt = doc.Editor;
            Point3d topLeftCorner;
            var i2Options = new PromptPointOptions("\n" + resManager.GetString("SelectAreaToCreatePortsListSpecifyFirstCorner"));

            // Any result other than OK, such as Esc, sets UserCancelled so ButtInsert_Click stops
            // looping.
            var i2Results = edt.GetPoint(i2Options);
            if (i2Results.Status != PromptStatus.OK)
            {
                UserCancelled = true;
                MiscMethods.acedPostCommandPrompt();
                return;
            }
            else
            {
                topLeftCorner = i2Results.Value;
                double height;
                var i3Options = new PromptCornerOptions("\n" + resManager.GetString("SpecifyOppositeCorner"), topLeftCorner);
                // The second corner is rubber-banded from the first point.
                i2Results = edt.GetCorner(i3Options);
                if (i2Results.Status != PromptStatus.OK)
                {
                    UserCancelled = true;
                    MiscMethods.acedPostCommandPrompt();
                    return;
                }
                else
                {
                    MiscMethods.acedPostCommandPrompt();
                    // The table height limit is the vertical distance. The higher of the two
                    // picked points, with its own X, becomes the insertion point. For example,
                    // corners (0,0) and (50,80) give height 80 and position (50,80).
                    height = Math.Abs(topLeftCorner.Y - i2Results.Value.Y);
                    if (topLeftCorner.Y < i2Results.Value.Y)
                    {
                        topLeftCorner = i2Results.Value;
                    }

                    var db = doc.Database;
                    // Editing the database from a form event needs the document locked; both the
                    // lock and the transaction are released at the end of these using blocks.
                    using (var trans = db.TransactionManager.StartTransaction())
                    using (var docLock = doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, null, null, false))
                    {
                        try
                        {
                            const string tableStyleName = "HyDraw Ports List";
                            int row;
                            int column;
                            int rowNotWritten;
                            var blockTable = (BlockTable)trans.GetObject(db.BlockTableId, OpenMode.ForWrite);
                            var tableStyleDictionary = (DBDictionary)trans.GetObject(doc.Database.TableStyleDictionaryId, OpenMode.ForRead);
                            TableStyle hyDrawStyle;
                            ObjectId tableStyleObjectID;
                            // GetAt throws when the named style is missing. The catch below then
                            // creates the style, while an existing style only has its text height,
                            // margins and text style refreshed.
                            try
                            {
                                tableStyleObjectID = tableStyleDictionary.GetAt(tableStyleName);
                                hyDrawStyle = (TableStyle)trans.GetObject(tableStyleObjectID, OpenMode.ForWrite);
                                this.UpdateTableStyleProperties(ref hyDrawStyle);
                                this.SetTableTextStyle(doc, trans, hyDrawStyle);
                            }
                            catch (Autodesk.AutoCAD.Runtime.Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                // The dictionary was opened for read, so it is upgraded before
                                // SetAt adds the new style.
                                tableStyleDictionary.UpgradeOpen();

                                // do something if the entry does not exist
                                hyDrawStyle = new TableStyle();
                                tableStyleObjectID = tableStyleDictionary.SetAt(tableStyleName, hyDrawStyle);
                                this.SetTableStyleProperties(hyDrawStyle);
                                // Set want we want from the style!
                                // textHeight && Border&cell commom values
                                // Then the tablestyle can be used by any table.
                                SetTableTextStyle(doc, trans, hyDrawStyle);
                                trans.AddNewlyCreatedDBObject(hyDrawStyle, true);
                                ProjectData.ClearProjectError();
                            }

                            var modelSpace = (BlockTableRecord)trans.GetObject(blockTable[BlockTableRecord.ModelSpace], OpenMode.ForWrite);

                            // The code below sets width and text in column 0 and row 0 before
                            // inserting anything. It therefore relies on the new table starting
                            // with a first row and column.
                            var portslistTable = new Autodesk.AutoCAD.DatabaseServices.Table();
                            portslistTable.TableStyle = tableStyleObjectID;
                            portslistTable.Position = topLeftCorner;
                            try
                            {
                                // Column index -1 addresses the whole first row; failures are
                                // ignored.
                                portslistTable.Cells[0, -1].Style = "_HEADER";
                            }
                            catch (Autodesk.AutoCAD.Runtime.Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                ProjectData.ClearProjectError();
                            }

                            // With headings above, row 0 gets the grid headers and data rows are
                            // written from row 1 down.
                            if (Operators.CompareString(CurrentFormat.Heading, "Above", false) == 0)
                            {
                                // ColumnCount - 2 stops before the hidden ObjectId column. For
                                // example, a grid with 4 columns gives drawing-table columns 0 to
                                // 2.
                                int loopTo = checked(this.DataGridPortList.ColumnCount - 2);
                                for (column = 0; column <= loopTo; column++)
                                {
                                    if (column == 0)
                                    {
                                        // oArrayofWidth is indexed by grid column position, which
                                        // matches the table ordinal because the grid columns were
                                        // created in table order.
                                        portslistTable.Columns[column].Width = oArrayofWidth[column];
                                        portslistTable.Cells[0, column].TextString = DataGridPortList.Columns[column].HeaderText;
                                    }
                                    else
                                    {
                                        portslistTable.InsertColumns(column, oArrayofWidth[column], 1);
                                        portslistTable.Cells[0, column].TextString = DataGridPortList.Columns[column].HeaderText;
                                    }
                                }
                                CellRange.Create(portslistTable, 0, 0, portslistTable.Rows.Count - 1, portslistTable.Columns.Count - 1);
                                row = 1;
                                int loopTo1 = checked(this.DataGridPortList.RowCount - 1);
                                // GenerateLayout updates Height before each check. Rows stop once
                                // the table is at least as tall as the picked height, but never
                                // before one row is written in this call. A tiny rectangle
                                // therefore still takes a row and the Insert loop always
                                // progresses.
                                for (rowNotWritten = noOfRowsCreated; rowNotWritten <= loopTo1; rowNotWritten++)
                                {
                                    portslistTable.GenerateLayout();
                                    // The check comes before the next row is added, so the last
                                    // row can push the table up to one row past the picked height.
                                    // For example, with a 50-unit limit and 8-unit rows, a header
                                    // and 5 rows reach 48 and a sixth row is still added, giving
                                    // 56.
                                    if (height <= portslistTable.Height & rowNotWritten > noOfRowsCreated)
                                    {
                                        break;
                                    }

                                    portslistTable.InsertRows(row, 0.25d, 1);
                                    int loopTo2 = checked(this.DataGridPortList.ColumnCount - 2);
                                    for (column = 0; column <= loopTo2; column++)
                                    {
                                        if (DataGridPortList.Rows[rowNotWritten].Cells[column].Value is object)
                                        {
                                            portslistTable.Cells[row, column].TextString = DataGridPortList.Rows[rowNotWritten].Cells[column].Value.ToString();
                                        }
                                    }

                                    row = checked(row + 1);
                                }
                            }
                            else if (Operators.CompareString(CurrentFormat.Heading, "Below", false) == 0)
                            {
                                int loopTo3 = checked(this.DataGridPortList.ColumnCount - 2);
                                for (column = 0; column <= loopTo3; column++)
                                {
                                    if (column == 0)
                                    {
                                        portslistTable.Columns[column].Width = oArrayofWidth[column];
                                    }
                                    else
                                    {
                                        portslistTable.InsertColumns(column, oArrayofWidth[column], 1);
                                    }
                                }
                                CellRange.Create(portslistTable, 0, 0, portslistTable.Rows.Count - 1, portslistTable.Columns.Count - 1);
                                row = 1;
                                int loopTo4 = checked(this.DataGridPortList.RowCount - 1);
                                for (rowNotWritten = noOfRowsCreated; rowNotWritten <= loopTo4; rowNotWritten++)
                                {
                                    portslistTable.GenerateLayout();
                                    if (height <= portslistTable.Height & rowNotWritten > noOfRowsCreated)
                                    {
                                        break;
                                    }

                                    portslistTable.InsertRows(row, 0.25d, 1);
                                    int loopTo5 = checked(this.DataGridPortList.ColumnCount - 2);
                                    for (column = 0; column <= loopTo5; column++)
                                    {
                                        if (DataGridPortList.Rows[rowNotWritten].Cells[column].Value is object)
                                        {
                                            portslistTable.Cells[checked(row - 1), column].TextString = DataGridPortList.Rows[rowNotWritten].Cells[column].Value.ToString();
                                        }
                                    }

                                    row = checked(row + 1);
                                }

                                int loopTo6 = checked(this.DataGridPortList.ColumnCount - 2);
                                for (column = 0; column <= loopTo6; column++)
                                {
                                    portslistTable.Cells[checked(portslistTable.Rows.Count - 1), column].TextString = DataGridPortList.Columns[column].HeaderText;
                                }
                            }
                            else
                            {
                                int loopTo7 = checked(this.DataGridPortList.ColumnCount - 2);
                                for (column = 0; column <= loopTo7; column++)
                                {
                                    if (column == 0)
                                    {
                                        portslistTable.Columns[column].Width = oArrayofWidth[column];
                                    }
                                    else
                                    {
                                        portslistTable.InsertColumns(column, oArrayofWidth[column], 1);
                                    }
                                }
                                CellRange.Create(portslistTable, 0, 0, portslistTable.Rows.Count - 1, portslistTable.Columns.Count - 1);
                                row = 0;
                                int loopTo8 = checked(this.DataGridPortList.RowCount - 1);
                                for (rowNotWritten = noOfRowsCreated; rowNotWritten <= loopTo8; rowNotWritten++)
                                {
                                    portslistTable.GenerateLayout();
                                    if (height <= portslistTable.Height & rowNotWritten > noOfRowsCreated)
                                    {
                                        break;
                                    }

                                    if (row > 0)
                                    {
                                        portslistTable.InsertRows(row, 0.25d, 1);
                                    }
                                    int loopTo9 = checked(this.DataGridPortList.ColumnCount - 2);
                                    for (column = 0; column <= loopTo9; column++)
                                    {
                                        if (DataGridPortList.Rows[rowNotWritten].Cells[column].Value is object)
                                        {
                                            portslistTable.Cells[row, column].TextString = DataGridPortList.Rows[rowNotWritten].Cells[column].Value.ToString();
                                        }
                                    }

                                    row = checked(row + 1);
                                }
                            }

                            int colAlignment;
                            int loopTo10 = checked(this.DataGridPortList.ColumnCount - 2);
                            // Column alignment comes from AlignmentHashTable; a missing key or a
                            // value other than 0, 1 or 2 gives middle-left.
                            for (column = 0; column <= loopTo10; column++)
                            {
                                colAlignment = 0;
                                if (this.AlignmentHashTable.Contains("Key" + DataGridPortList.Columns[column].Name.ToUpper(resManager.GetEnCurrentCulture())))
                                {
                                    colAlignment = Conversions.ToInteger(this.AlignmentHashTable["Key" + DataGridPortList.Columns[column].Name.ToUpper(resManager.GetEnCurrentCulture())]);
                                }

                                switch (colAlignment)
                                {
                                    case 0:
                                        {
                                            portslistTable.Columns[column].Alignment = CellAlignment.MiddleLeft;
                                            break;
                                        }

                                    case 1:
                                        {
                                            portslistTable.Columns[column].Alignment = CellAlignment.MiddleCenter;
                                            break;
                                        }

                                    case 2:
                                        {
                                            portslistTable.Columns[column].Alignment = CellAlignment.MiddleRight;
                                            break;
                                        }

                                    default:
                                        {
                                            portslistTable.Columns[column].Alignment = CellAlignment.MiddleLeft;
                                            break;
                                        }
                                }
                            }

                            // With a heading row, the rows written are the table rows minus one,
                            // so a table of 1 header plus 6 data rows advances the count by 6;
                            // without headings every row counts.
                            if (Operators.CompareString(CurrentFormat.Heading, "Above", false) == 0 | Operators.CompareString(CurrentFormat.Heading, "Below", false) == 0)
                            {
                                this.noOfRowsCreated += (short)(portslistTable.Rows.Count - 1);
                            }
                            else
                            {
                                this.noOfRowsCreated += (short)portslistTable.Rows.Count;
                            }

                            // Applies header and data row styles and per-cell alignment before the
                            // text height override below.
                            this.SetAllignmentForCell(ref portslistTable, CurrentFormat.Heading);
                            var range = CellRange.Create(portslistTable, 0, 0, portslistTable.Rows.Count - 1, portslistTable.Columns.Count - 1);
                            // The text height is forced on every cell so the format's size wins
                            // over the style.
                            range.TextHeight = textHeight;
                            portslistTable.GenerateLayout();
                            // The table is appended to model space and registered with the
                            // transaction before the commit.
                            modelSpace.AppendEntity(portslistTable);
                            trans.AddNewlyCreatedDBObject(portslistTable, true);
                            trans.Commit();
                        }
                        catch (Autodesk.AutoCAD.Runtime.Exception ex)
                        {
                            ProjectData.SetProjectError(ex);
                            trans.Abort();
                            ProjectData.ClearProjectError();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sets row styles and per-cell alignment for the heading layouts. Above makes row 0 the
        /// header, row 1 data, and aligns row 1. Below makes the last row the header, the row
        /// before it and row 0 data, and aligns those two data rows. Tables without headings are
        /// left as they are. AutoCAD errors are shown in a message box.
        /// </summary>
        private void SetAllignmentForCell(ref Autodesk.AutoCAD.DatabaseServices.Table portslistTable, string HeadingStyle)
        {
            int j;
            int colAlignment;
            try
            {
                if (Operators.CompareString(HeadingStyle, "Above", false) == 0)
                {
                    portslistTable.Rows[0].Style = "_HEADER";
                    portslistTable.Rows[1].Style = "_DATA";
                    int loopTo = checked(this.DataGridPortList.ColumnCount - 2);
                    for (j = 0; j <= loopTo; j++)
                    {
                        colAlignment = 0;
                        if (this.AlignmentHashTable.Contains("Key" + DataGridPortList.Columns[j].Name.ToUpper(resManager.GetEnCurrentCulture())))
                        {
                            colAlignment = Conversions.ToInteger(this.AlignmentHashTable["Key" + DataGridPortList.Columns[j].Name.ToUpper(resManager.GetEnCurrentCulture())]);
                        }

                        switch (colAlignment)
                        {
                            case 0:
                                {
                                    portslistTable.Cells[1, j].Alignment = CellAlignment.MiddleLeft;
                                    break;
                                }

                            case 1:
                                {
                                    portslistTable.Cells[1, j].Alignment = CellAlignment.MiddleCenter;
                                    break;
                                }

                            case 2:
                                {
                                    portslistTable.Cells[1, j].Alignment = CellAlignment.MiddleRight;
                                    break;
                                }

                            default:
                                {
                                    portslistTable.Cells[1, j].Alignment = CellAlignment.MiddleLeft;
                                    break;
                                }
                        }
                    }
                }
                else if (Operators.CompareString(HeadingStyle, "Below", false) == 0)
                {
                    portslistTable.Rows[checked(portslistTable.Rows.Count - 1)].Style = "_HEADER";
                    portslistTable.Rows[checked(portslistTable.Rows.Count - 2)].Style = "_DATA";
                    portslistTable.Rows[0].Style = "_DATA";
                    int loopTo1 = checked(this.DataGridPortList.ColumnCount - 2);
                    for (j = 0; j <= loopTo1; j++)
                    {
                        colAlignment = 0;
                        if (this.AlignmentHashTable.Contains("Key" + DataGridPortList.Columns[j].Name.ToUpper(resManager.GetEnCurrentCulture())))
                        {
                            colAlignment = Conversions.ToInteger(this.AlignmentHashTable["Key" + DataGridPortList.Columns[j].Name.ToUpper(resManager.GetEnCurrentCulture())]);
                        }

                        switch (colAlignment)
                        {
                            case 0:
                                {
                                    portslistTable.Cells[0, j].Alignment = CellAlignment.MiddleLeft;
                                    portslistTable.Cells[checked(portslistTable.Rows.Count - 2), j].Alignment = CellAlignment.MiddleLeft;
                                    break;
                                }

                            case 1:
                                {
                                    portslistTable.Cells[0, j].Alignment = CellAlignment.MiddleCenter;
                                    portslistTable.Cells[checked(portslistTable.Rows.Count - 2), j].Alignment = CellAlignment.MiddleCenter;
                                    break;
                                }

                            case 2:
                                {
                                    portslistTable.Cells[0, j].Alignment = CellAlignment.MiddleRight;
                                    portslistTable.Cells[checked(portslistTable.Rows.Count - 2), j].Alignment = CellAlignment.MiddleRight;
                                    break;
                                }

                            default:
                                {
                                    portslistTable.Cells[0, j].Alignment = CellAlignment.MiddleLeft;
                                    portslistTable.Cells[checked(portslistTable.Rows.Count - 2), j].Alignment = CellAlignment.MiddleLeft;
                                    break;
                                }
                        }
                    }
                }
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Fills a newly created style: a localized description, the title row suppressed, and the
        /// same text heights and margin rule that UpdateTableStyleProperties applies to an existing
        /// style.
        /// </summary>
        private void SetTableStyleProperties(TableStyle acTableStyle)
        {
            acTableStyle.Description = resManager.GetString("StyleForHydrawPortsList");
            acTableStyle.IsTitleSuppressed = true;
            acTableStyle.SetTextHeight(textHeight, (int)RowType.DataRow);
            acTableStyle.SetTextHeight(textHeight, (int)RowType.TitleRow);
            acTableStyle.SetTextHeight(textHeight, (int)RowType.HeaderRow);
            double cellMargin = 1.0d;
            if (DrawingUnit == Settings.EnumDrawingLengthUnit.kInch)
            {
                cellMargin = 0.04d;
            }

            acTableStyle.SetMargin(CellMargins.Top, cellMargin, "_DATA");
            acTableStyle.SetMargin(CellMargins.Bottom, cellMargin, "_DATA");
            acTableStyle.SetMargin(CellMargins.Left, cellMargin, "_DATA");
            acTableStyle.SetMargin(CellMargins.Right, cellMargin, "_DATA");
            acTableStyle.SetMargin(CellMargins.Top, cellMargin, "_TITLE");
            acTableStyle.SetMargin(CellMargins.Bottom, cellMargin, "_TITLE");
            acTableStyle.SetMargin(CellMargins.Left, cellMargin, "_TITLE");
            acTableStyle.SetMargin(CellMargins.Right, cellMargin, "_TITLE");
            acTableStyle.SetMargin(CellMargins.Top, cellMargin, "_HEADER");
            acTableStyle.SetMargin(CellMargins.Bottom, cellMargin, "_HEADER");
            acTableStyle.SetMargin(CellMargins.Left, cellMargin, "_HEADER");
            acTableStyle.SetMargin(CellMargins.Right, cellMargin, "_HEADER");
        }

        /// <summary>
        /// Once the form is visible, CUtility positions it for the current screen.
        /// </summary>
        private void FPortList_Shown(object sender, EventArgs e)
        {
            CUtility.GetFormLocationAsPerScreen(this);
        }

        /// <summary>
        /// Any exception from the export is reported with a single localized message.
        /// </summary>
        private void ButtExporttoExcel_Click(object sender, EventArgs e)
        {
            try
            {
                ExporttoExcelFile();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(resManager.GetString("ErrorOccurredWhileExportingPortsListToExcel"), MsgBoxStyle.OkOnly, this.Text);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Writes the visible grid columns to the first sheet of an Excel workbook, with the
        /// heading row placed according to the format. It then asks for a file name and saves in
        /// the format matching the chosen extension. Excel is quit whether or not a file was saved.
        /// </summary>
        public void ExporttoExcelFile()
        {
            bool IsHeadingAlongRow;
            int rowNumber;
            object excelApplication;
            long excelFileType;
            // Row of the heading line; it stays 0 only for formats without headings, where no
            // heading is written.
            int rowOffset = default;
            int i, j, k;
            {
                Microsoft.Office.Interop.Excel.Range demoRange;
                Microsoft.Office.Interop.Excel.Worksheet myWorksheet;
                try
                {
                    excelApplication = new Microsoft.Office.Interop.Excel.Application();
                }
                catch (Autodesk.AutoCAD.Runtime.Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly, this.Text);
                    ProjectData.ClearProjectError();
                    return;
                }

                // Excel is kept hidden and, where allowed, its alerts are turned off so SaveAs
                // does not stop on prompts.
                NewLateBinding.LateSet(excelApplication, null, "Visible", new object[] { false }, null, null);
                try
                {
                    NewLateBinding.LateSet(excelApplication, null, "DisplayAlerts", new object[] { false }, null, null);
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }

                // A new Excel instance may have no workbook or sheet yet, so one of each is added
                // when missing.
                if (NewLateBinding.LateGet(excelApplication, null, "ActiveWorkbook", new object[0], null, null, null) is null)
                {
                    NewLateBinding.LateCall(NewLateBinding.LateGet(excelApplication, null, "Workbooks", new object[0], null, null, null), null, "Add", new object[0], null, null, null, true);
                }

                if (Operators.ConditionalCompareObjectEqual(NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(excelApplication, null, "ActiveWorkbook", new object[0], null, null, null), null, "Sheets", new object[0], null, null, null), null, "Count", new object[0], null, null, null), 0, false))
                {
                    NewLateBinding.LateCall(NewLateBinding.LateGet(NewLateBinding.LateGet(excelApplication, null, "ActiveWorkbook", new object[0], null, null, null), null, "Sheets", new object[0], null, null, null), null, "Add", new object[0], null, null, null, true);
                }

                myWorksheet = (Microsoft.Office.Interop.Excel.Worksheet)NewLateBinding.LateGet(NewLateBinding.LateGet(excelApplication, null, "ActiveWorkbook", new object[0], null, null, null), null, "Sheets", new object[] { 1 }, null, null, null);
                // Clears a fixed block from A1 to Z1000 before writing.
                myWorksheet.Range["A1:Z1000"].Clear();
                demoRange = myWorksheet.Cells;
                rowNumber = 1;
                IsHeadingAlongRow = true;
                // With headings above, they go in row 1 and data starts at row 2. With headings
                // below, data fills rows 1 to n and headings go in row n + 1, so 5 rows put the
                // headings in row 6.
                if (Operators.CompareString(this.CurrentFormat.Heading, "Above", false) == 0)
                {
                    rowOffset = rowNumber;
                    rowNumber++;
                }
                else if (Operators.CompareString(this.CurrentFormat.Heading, "Below", false) == 0)
                {
                    rowOffset = checked(rowNumber + DataGridPortList.Rows.Count);
                }
                else if (Operators.CompareString(this.CurrentFormat.Heading, "NoHeader", false) == 0)
                {
                    IsHeadingAlongRow = false;
                }

                int loopTo = checked(this.DataGridPortList.Columns.Count - 2);
                for (i = 0; i <= loopTo; i++)
                {
                    if (IsHeadingAlongRow)
                    {
                        demoRange[rowOffset, checked(1 + i)] = this.DataGridPortList.Columns[i].HeaderText;
                        // Heading cells are made bold at size 10 through late-bound Font calls.
                        NewLateBinding.LateSetComplex(NewLateBinding.LateGet(demoRange[rowOffset, checked(1 + i)], null, "Font", new object[0], null, null, null), null, "FontStyle", new object[] { "Bold" }, null, null, false, true);
                        NewLateBinding.LateSetComplex(NewLateBinding.LateGet(demoRange[rowOffset, checked(1 + i)], null, "Font", new object[0], null, null, null), null, "Size", new object[] { 10 }, null, null, false, true);
                    }
                }

                // Columns A to Z are formatted as text, so values such as "0012" or "1-2" keep
                // their exact text instead of being converted by Excel.
                myWorksheet.Range["A:Z"].NumberFormat = "@";
                int loopTo1 = checked(this.DataGridPortList.Rows.Count - 1);
                for (j = 0; j <= loopTo1; j++)
                {
                    int loopTo2 = checked(this.DataGridPortList.Columns.Count - 2);
                    for (k = 0; k <= loopTo2; k++)
                    {
                        if (this.DataGridPortList.Rows[j].Cells[k].Value is object)
                        {
                            checked
                            {
                                // Excel rows and columns are 1-based, hence rowNumber + j and k +
                                // 1.
                                demoRange[rowNumber + j, k + 1] = this.DataGridPortList.Rows[j].Cells[k].Value.ToString();
                            }
                        }
                    }
                }

                // Columns are auto-fitted over rows 1 up to the grid's row count.
                myWorksheet.Range["A1:Z" + Conversions.ToString(this.DataGridPortList.Rows.Count)].Columns.AutoFit();
                this.SaveFileDialog1.DefaultExt = ".xls;.xlsx";
                this.SaveFileDialog1.FileName = resManager.GetString("PortsList");
                this.SaveFileDialog1.Title = resManager.GetString("SavePortsList");
                this.SaveFileDialog1.InitialDirectory = Conversions.ToString(46);
                this.SaveFileDialog1.AddExtension = true;
                this.SaveFileDialog1.Filter = "Excel Workbook (.xlsx)|*.xlsx|Excel 97-2003 Workbook (.xls)|*.xls|Excel Macro Enabled Workbook (*.xlsm)|*.xlsm";
                try
                {
                    if (this.SaveFileDialog1.ShowDialog(this) == DialogResult.OK)
                    {
                        // The chosen extension selects the number passed to SaveAs: ".xls" gives
                        // 56, ".xlsx" gives 51, ".xlsm" gives 52, and any other extension falls
                        // back to 56.
                        var FileExt = System.IO.Path.GetExtension(this.SaveFileDialog1.FileName).ToLowerInvariant();
                        if (Operators.CompareString(FileExt, ".xls", false) == 0)
                        {
                            excelFileType = 56L;
                        }
                        else if (Operators.CompareString(FileExt, ".xlsx", false) == 0)
                        {
                            excelFileType = 51L;
                        }
                        else if (Operators.CompareString(FileExt, ".xlsm", false) == 0)
                        {
                            excelFileType = 52L;
                        }
                        else
                        {
                            excelFileType = 56L;
                        }

                        myWorksheet.SaveAs(this.SaveFileDialog1.FileName, excelFileType);
                    }
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Interaction.MsgBox(ex.Message + Environment.NewLine + resManager.GetString("ItMayBeOpenInAnotherApplication"), MsgBoxStyle.OkOnly, this.Text);
                    ProjectData.ClearProjectError();
                }

                // Excel is quit and the references are dropped. GC.Collect lets the COM wrappers
                // be finalized so the Excel process can end.
                NewLateBinding.LateCall(excelApplication, null, "Quit", new object[0], null, null, null, true);
                excelApplication = null;
                myWorksheet = null;
                demoRange = null;
                GC.Collect();
            }
        }
    }
}
