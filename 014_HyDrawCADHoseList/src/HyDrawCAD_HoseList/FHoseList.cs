/*
 * Builds a hose assembly list from the AutoCAD symbols handed to the form, shows it in a grid for
 * review, then draws it into model space as AutoCAD tables or saves it as an Excel workbook. Next
 * runs the pipeline: ReadHoseListSettings shapes HoseListTable from the chosen format, ReadSymbols
 * adds a row per listed symbol, an optional pass merges identical hoses, and the result is copied
 * into DataGridHoseList and sorted. From then on the grid, not the table, is the source for
 * editing, drawing and export. Insert calls DrawHoseList repeatedly, one picked rectangle per
 * table, until noOfRowsCreated reaches the grid row count.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using HyDrawCAD2021_Utility;
using HyDrawCAD_CommonFunction;
using HyDrawCAD_DataInterface;
using HyDrawCAD_InsertSymbol;
using HyDrawControls;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using RenneRo;

namespace HyDrawCAD_HoseList
{
	public partial class FHoseList : Form
	{
		/// <summary>
		/// Scope values for CreateHoseList's selType parameter; the list is always built from
		/// SelectedSymbolsId, whatever value is passed.
		/// </summary>
		public enum SelectionType
		{
			AllPages = 1,
			ActivePage = 2,
			ActiveSelecttion = 3
		}
		/// <summary>
		/// Working table of the list: the format's columns in order, then DublicateStatus while
		/// grouping, then Name and AssemblyID; the grouping passes read column 0 as the item
		/// number.
		/// </summary>
		private System.Data.DataTable HoseListTable;
		/// <summary>
		/// Set by ReadHoseListSettings when the format has a column whose internal name is QUANTITY
		/// in any letter case; decides between counting duplicates and merging their item numbers.
		/// </summary>
		private bool isQuantityIncludes;
		/// <summary>
		/// Copy of the Group identical items check box taken when the list is built;
		/// ReadHoseListSettings and ReadSymbolData both branch on it.
		/// </summary>
		private bool isGroupIdentical;
		/// <summary>
		/// Columns of the chosen format; IsIdenticalHose compares rows over these.
		/// </summary>
		private Columns[] selectedColumns;

		private CUtility oUtility;

		/// <summary>
		/// Maps "Key" plus the upper-cased internal column name to the format's alignment code;
		/// drawn tables read 0 as left, 1 as centre, 2 as right and anything else as left.
		/// </summary>
		private Hashtable AlignmentHashTable;

		private SymbolProperty oSymbolProperty;

		/// <summary>
		/// Index of the next grid row still to be drawn; ButtInsert_Click resets it to 0 and each
		/// DrawHoseList call advances it by the data rows it placed.
		/// </summary>
		private short noOfRowsCreated;

		/// <summary>
		/// Naming style that picks which HoseNamingFormat method groups rows in CreateHoseList.
		/// </summary>
		private Settings.EnumNamingStyle numberingOptions;
		/// <summary>
		/// The single live form handed out by GetInstance; cleared in FHoseList_Disposed so a new
		/// one can be made.
		/// </summary>
		private static FHoseList myInstance;

		/// <summary>
		/// Text height for the drawn table in drawing units; DrawHoseList replaces the value read
		/// at load with the format's own size.
		/// </summary>
		private double textHeight;
		/// <summary>
		/// Column widths in drawing units, indexed like the format's columns; DrawHoseList uses
		/// them as the table column widths.
		/// </summary>
		private double[] oArrayofWidth;
		/// <summary>
		/// Deserialized list settings file; its "HoseAssemblyList" entry holds the available
		/// formats and the default format name.
		/// </summary>
		private ListSettings oHoseList;

		/// <summary>
		/// Chooses inch or millimetre cell margins in the table style methods.
		/// </summary>
		private Settings.EnumDrawingLengthUnit DrawingUnit;

		private double HeaderHeight;
		/// <summary>
		/// Symbols the list is built from, as passed to the constructor.
		/// </summary>
		private ObjectIdCollection SelectedSymbolsId;
		/// <summary>
		/// Shared localizer for all forms; it must be set through SetResourceManager before a form
		/// is constructed, since the constructor localizes the control texts with it.
		/// </summary>
		private static ResManager resManager;
		/// <summary>
		/// Format chosen in cmbFormats; drives heading placement, letter case, units in the header,
		/// sort direction and text size.
		/// </summary>
		private Formats CurrentFormat;
		/// <summary>
		/// Joins an assembly ID to an item ID; "." unless the settings ask for a dash.
		/// </summary>
		private string AssemblyIDSeparator;

		/// <summary>
		/// Stored in a static field, so one call serves every form created afterwards.
		/// </summary>
		public static void SetResourceManager(ResManager oResourceManager)
		{
			resManager = oResourceManager;
		}

		/// <summary>
		/// Subscribes the lifecycle handlers, sets defaults, then builds the controls; localization
		/// has to follow InitializeComponent because it walks the created Controls and rewrites the
		/// caption passed by reference.
		/// </summary>
		public FHoseList(ObjectIdCollection SymbolsId) : base()
		{
			this.Disposed += FHoseList_Disposed;
			Shown += FHoseList_Shown;
			Load += FHoseList_Load;
			selectedColumns = null;
			oUtility = new CUtility();
			noOfRowsCreated = 1;
			CurrentFormat = null;
			AssemblyIDSeparator = ".";
			InitializeComponent();
			SelectedSymbolsId = SymbolsId;
			string FormText = Text;
			resManager.UpdateFromResourceFile(this.Controls, ref FormText);
			Text = FormText;
		}
		/// <summary>
		/// Clears myInstance so GetInstance can create a fresh form, and drops the list state held
		/// by this one.
		/// </summary>
		private void FHoseList_Disposed(object sender, EventArgs e)
		{
			myInstance = null;
			HoseListTable = null;
			isQuantityIncludes = false;
			selectedColumns = null;
			oUtility = null;
			oSymbolProperty = null;
		}
		/// <summary>
		/// Opens on the first step: only PanelTop is shown, the form is sized around it with
		/// DPI-scaled padding, the formats are loaded and the text height and unit are taken from
		/// the drawing's settings.
		/// </summary>
		private void FHoseList_Load(object sender, EventArgs e)
		{
			oSymbolProperty = new SymbolProperty(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument);
			PanelTop.Visible = true;
			PanelBottom.Visible = false;
			PanelBottom.Dock = System.Windows.Forms.DockStyle.None;
			this.MinimumSize = new System.Drawing.Size((int) Math.Round(PanelTop.Width + ChangeDimValueAccordingToDPI(5.0d, this)), (int) Math.Round(PanelTop.Height + ChangeDimValueAccordingToDPI(30d, this)));
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			Graphics oGraphics = this.CreateGraphics();
			// At 120 DPI the height padding is 40 scaled units rather than 30, e.g. 40 * 120 / 96
			// = 50 pixels instead of 37.5.
			if (oGraphics.DpiX == 120)
			{
				this.Width = (int) Math.Round(PanelTop.Width + ChangeDimValueAccordingToDPI(5d, this));
				this.Height = (int) Math.Round(PanelTop.Height + ChangeDimValueAccordingToDPI(40d, this));
			}
			else
			{
				this.Width = (int) Math.Round(PanelTop.Width + ChangeDimValueAccordingToDPI(5d, this));
				this.Height = (int) Math.Round(PanelTop.Height + ChangeDimValueAccordingToDPI(30d, this));
			}
			PanelTop.Dock = System.Windows.Forms.DockStyle.Top;
			Settings oAppSettings = new Settings();
			// The settings returned by ReadData replace the new Settings object; the first object
			// only gives the variable a value.
			oAppSettings = CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument);
			// Imperial drawings use the inch list text size and inch units, every other setting
			// the millimetre ones.
			if (oAppSettings.DrawingUnit == Settings.EnumUnitType.kImperial)
			{
				textHeight = oAppSettings.ListTextSizeIN;
				DrawingUnit = Settings.EnumDrawingLengthUnit.kInch;
			}
			else
			{
				textHeight = oAppSettings.ListTextSizeMM;
				DrawingUnit = Settings.EnumDrawingLengthUnit.kMm;
			}
			// Fills cmbFormats and selects the default format; if the settings file can't be read
			// the box stays empty and Next later refuses to start.
			LoadFormats();
			// Checking the option fires RadActivePage_CheckedChanged, which highlights the button.
			RadActivePage.Checked = true;
			ToolTip1.SetToolTip(ButtDelete, resManager.GetString("Delete"));
			ToolTip1.SetToolTip(ButtUp, resManager.GetString("MoveUp"));
			ToolTip1.SetToolTip(ButtDown, resManager.GetString("MoveDown"));
			// When grouping is switched off in the settings the box is forced off and locked, so
			// the user can't turn it back on here.
			if (oAppSettings.HoseGroupIdenticalItems == false)
			{
				ChkGroupIdentical.CheckState = CheckState.Unchecked;
				ChkGroupIdentical.Enabled = false;
			}
		}
		/// <summary>
		/// Builds HoseListTable for the chosen format and, when grouping is on, collapses identical
		/// rows. With a quantity column, duplicates are counted by one of the HoseNamingFormat
		/// methods and the absorbed rows marked "NA" and removed; without one, GroupWithoutQuantity
		/// merges their item numbers. The table must exist before ReadSymbols adds rows, and the
		/// grouping passes read the AssemblyID column that ReadSymbolData adds.
		/// </summary>
		private void CreateHoseList(SelectionType selType, bool isQuantity, bool UserCancelled)
		{
			selType = selType;
			Settings oUtility = new Settings();
			oUtility = CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument);
			// isQuantity is the check box state, so "grouping on" and "has a quantity column" are
			// separate switches.
			isGroupIdentical = isQuantity;
			ReadHoseListSettings(oUtility);
			// Only a dash setting changes the separator; any other value keeps the "." set in the
			// constructor.
			if (oUtility.ItemIDSeparator == Settings.EnumItemIDSeparator.kDash)
			{
				AssemblyIDSeparator = "-";
			}
			ReadSymbols();
			if (isGroupIdentical)
			{
				if (isQuantityIncludes)
				{
					// Sequential numbering with separate hose IDs: the hose item ID settings pick
					// the pass, alphabetic counts using the number-letter split of
					// HoseNamingFormat1, dot and dash separators formats 2 and 3, and no separator
					// with no count the whole-number match of format 4. If hose grouping is off in
					// the settings no pass runs and every row keeps Quantity "1".
					if (numberingOptions == Settings.EnumNamingStyle.kOptionSequential && !oUtility.HoseItemIDSameAsComponent)
					{
						if (oUtility.HoseGroupIdenticalItems)
						{
							if (oUtility.HoseItemIDCount == Settings.EnumItemIDCount.kAlphabetic)
							{
								HoseNamingFormat1();
							}
							else if (oUtility.HoseItemIDSeparator == Settings.EnumItemIDSeparator.kDot)
							{
								HoseNamingFormat2();
							}
							else if (oUtility.HoseItemIDSeparator == Settings.EnumItemIDSeparator.kDash)
							{
								HoseNamingFormat3();
							}
							else if (oUtility.HoseItemIDSeparator == Settings.EnumItemIDSeparator.kNone & oUtility.HoseItemIDCount == Settings.EnumItemIDCount.kNone)
							{
								HoseNamingFormat4();
							}
						}
					}
					else if (numberingOptions == Settings.EnumNamingStyle.kOptionSequential & oUtility.HoseItemIDSameAsComponent)
					{
						if (oUtility.CompGroupIdenticalItems)
						{
							if (oUtility.ComponentItemIDCount == Settings.EnumItemIDCount.kAlphabetic)
							{
								HoseNamingFormat1();
							}
							else if (oUtility.ComponentItemIDSeparator == Settings.EnumItemIDSeparator.kDot)
							{
								HoseNamingFormat2();
							}
							else if (oUtility.ComponentItemIDSeparator == Settings.EnumItemIDSeparator.kDash)
							{
								HoseNamingFormat3();
							}
							else if (oUtility.ComponentItemIDCount == Settings.EnumItemIDCount.kNone)
							{
								HoseNamingFormat4();
							}
						}
					}
					else if (numberingOptions == Settings.EnumNamingStyle.kOption1)
					{
						HoseNamingFormat1();
					}
					else if (numberingOptions == Settings.EnumNamingStyle.kOption2)
					{
						HoseNamingFormat2();
					}
					else if (numberingOptions == Settings.EnumNamingStyle.kOption3)
					{
						HoseNamingFormat3();
					}
					else if (numberingOptions == Settings.EnumNamingStyle.kOption0)
					{
						HoseNamingFormat4();
					}
					// The passes only mark absorbed rows with Quantity "NA"; this drops them.
					RemoveDublicateRow();
				}
				else
				{
					GroupWithoutQuantity();
				}
			}
			// DublicateStatus is only a work column; removing it leaves the format columns
			// followed by Name and AssemblyID, the layout ButtNext_Click expects when it hides the
			// last two grid columns.
			if (HoseListTable.Columns.Contains("DublicateStatus"))
			{
				HoseListTable.Columns.Remove("DublicateStatus");
			}
			lblStatus.Visible = true;
			Refresh();
		}
		/// <summary>
		/// Merges rows that match on every compared column into the earlier row, joining item
		/// numbers with ", ". For rows with item numbers "3", "7" and "9" and equal other values,
		/// row 0 ends as "3, 7, 9" and rows 1 and 2 are removed. Only rows still marked True by
		/// ReadSymbolData can be absorbed.
		/// </summary>
		private void GroupWithoutQuantity()
		{
			if (HoseListTable == null)
			{
				return;
			}
			bool DublicateItem;
			int i, j, k, l;
			int loopTo = (int) Conversion.Val(HoseListTable.Rows.Count - 1);
			for (i = 0; i <= loopTo; i++)
			{
				int loopTo1 = (int) Conversion.Val(HoseListTable.Rows.Count - 1);
				for (j = i + 1; j <= loopTo1; j++)
				{
					if (Operators.ConditionalCompareObjectEqual(HoseListTable.Rows[j]["DublicateStatus"], true, false))
					{
						DublicateItem = true;
						// Compares columns 1 to Count - 3, so the item number in column 0 and the
						// trailing Name and AssemblyID columns are left out of the match.
						int loopTo2 = (int) Conversion.Val(HoseListTable.Columns.Count - 3);
						for (k = 1; k <= loopTo2; k++)
						{
							if (HoseListTable.Rows[i][k].ToString() != HoseListTable.Rows[j][k].ToString())
							{
								DublicateItem = false;
								break;
							}
						}
						if (DublicateItem)
						{
							HoseListTable.Rows[j]["DublicateStatus"] = false;
							HoseListTable.Rows[i][0] = HoseListTable.Rows[i][0] + ", " + HoseListTable.Rows[j][0];
						}
					}
				}
			}
			// Walks backwards so RemoveAt doesn't shift rows that are still to be checked.
			for (l = HoseListTable.Rows.Count - 1; l >= 0; l--)
			{
				if (Operators.ConditionalCompareObjectEqual(HoseListTable.Rows[l]["DublicateStatus"], false, false))
				{
					HoseListTable.Rows.RemoveAt(l);
				}
			}
			if (HoseListTable.Columns.Contains("DublicateStatus"))
			{
				HoseListTable.Columns.Remove("DublicateStatus");
			}
		}

		/// <summary>
		/// Opens each selected symbol read-only in one transaction and hands it to ReadSymbolData.
		/// An exception aborts the transaction and ends the loop without a message; rows already
		/// added stay in HoseListTable, which is not part of the transaction.
		/// </summary>
		private void ReadSymbols()
		{
			Database AcCurDb;
			Document oDwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
			AcCurDb = oDwg.Database;
			Transaction Transaction = AcCurDb.TransactionManager.StartTransaction();
			try
			{
				foreach (Autodesk.AutoCAD.DatabaseServices.ObjectId SymbolID in SelectedSymbolsId)
				{
					Autodesk.AutoCAD.DatabaseServices.Entity Symbol = (Autodesk.AutoCAD.DatabaseServices.Entity) Transaction.GetObject(SymbolID, OpenMode.ForRead);
					ReadSymbolData(Symbol);
				}
				Transaction.Commit();
			}
			catch (Exception ex)
			{
				Transaction.Abort();
			}
			finally
			{
				Transaction.Dispose();
			}
		}
		/// <summary>
		/// Recreates HoseListTable from the format named in cmbFormats: one column per format
		/// column with a non-empty internal name, captioned with its display name, plus the
		/// alignment and width lookups used when drawing. The name match trims both sides and is
		/// case-sensitive.
		/// </summary>
		private void ReadHoseListSettings(Settings oSettings)
		{
			System.Data.DataColumn PartNoCol;
			Formats[] Formats = oHoseList.Lists["HoseAssemblyList"].Format;
			string LayoutName = cmbFormats.Text;
			var loopTo = (int) Conversion.Val(Formats.Length - 1);
			for (int i = 0; i <= loopTo; i++)
			{
				if (Operators.CompareString(Formats[i].Name.Trim(), LayoutName.Trim(), false) == 0)
				{
					selectedColumns = Formats[i].Columns;
					CurrentFormat = Formats[i];
					break;
				}
			}
			// When no name matched and no columns are left from an earlier build, the first
			// format's columns are used.
			if (selectedColumns == null)
			{
				selectedColumns = Formats[0].Columns;
			}
			HoseListTable = new System.Data.DataTable();
			PartNoCol = null;
			AlignmentHashTable = new Hashtable();
			// Sized to the format's column count; for 5 columns the array holds indexes 0 to 4.
			oArrayofWidth = new double[(int) Conversion.Val(selectedColumns.Length - 1) + 1];
			isQuantityIncludes = false;
			int loopTo1 = (int) Conversion.Val(selectedColumns.Length - 1);
			for (int i = 0; i <= loopTo1; i++)
			{
				if (Operators.CompareString(selectedColumns[i].InternalName, string.Empty, false) != 0)
				{
					if (Operators.CompareString(selectedColumns[i].InternalName.ToUpperInvariant(), "QUANTITY", false) == 0)
					{
						isQuantityIncludes = true;
					}
					PartNoCol = HoseListTable.Columns.Add(selectedColumns[i].InternalName);
					PartNoCol.Caption = selectedColumns[i].Name;
					// The key, e.g. "KeyHOSEID", is what DrawHoseList and SetAllignmentForCell
					// look up.
					AlignmentHashTable.Add("Key" + PartNoCol.ColumnName.ToUpperInvariant(), selectedColumns[i].IntColAlignment);
					// Width converted to the drawing's unit so it can be used directly as a table
					// column width.
					oArrayofWidth[i] = selectedColumns[i].GetWidthinCurrentUnit(oSettings.DrawingUnit);
				}
				PartNoCol = null;
			}
			// The flag column exists only while grouping; CreateHoseList removes it again.
			if (isGroupIdentical)
			{
				PartNoCol = null;
				PartNoCol = HoseListTable.Columns.Add("DublicateStatus");
				PartNoCol.Caption = resManager.GetString("DublicateStatus");
			}
			PartNoCol = null;
			// Name holds the "Key" plus handle text that ties a row back to its drawing entity.
			PartNoCol = HoseListTable.Columns.Add("Name");
			PartNoCol.Caption = resManager.GetString("Name");
			oSettings = null;
		}
		/// <summary>
		/// Reads the list settings XML into oHoseList, fills cmbFormats with every hose assembly
		/// format name and selects the default. The default is matched by trimmed, case-sensitive
		/// name; with no match index 0 and the first format are used. When the file can't be read
		/// or has no hose assembly list the user is told to create a format first.
		/// </summary>
		private void LoadFormats()
		{
			string DefaultLayout;
			int CurrentLayoutInd = default;
			Formats[] Formats;
			var serializer = new System.Xml.Serialization.XmlSerializer(typeof(ListSettings));
			string ListsSettingsFile = oUtility.ListsSettingsFile;
			try
			{
				using (var reader = new System.IO.StreamReader(ListsSettingsFile))
					oHoseList = (ListSettings) serializer.Deserialize(reader);
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(resManager.GetString("NoHoseListFormatExistsCreateAFormatBeforeRunningThisCommand"), MsgBoxStyle.OkOnly, this.Text);
				return;
			}
			if (oHoseList.Lists["HoseAssemblyList"] == null)
			{
				Interaction.MsgBox(resManager.GetString("NoHoseListFormatExistsCreateAFormatBeforeRunningThisCommand"), MsgBoxStyle.OkOnly, this.Text);
				return;
			}
			DefaultLayout = oHoseList.Lists["HoseAssemblyList"].DefaultFormat;
			Formats = oHoseList.Lists["HoseAssemblyList"].Format;
			int loopTo = (int) Conversion.Val(Formats.Length - 1);
			for (int i = 0; i <= loopTo; i++)
			{
				cmbFormats.Items.Add(Formats[i].Name);
				if (Operators.CompareString(Formats[i].Name.Trim(), DefaultLayout.Trim(), false) == 0)
				{
					CurrentLayoutInd = i;
					CurrentFormat = Formats[i];
				}
			}
			if (CurrentFormat == null)
			{
				CurrentFormat = Formats[0];
			}
			cmbFormats.SelectedIndex = CurrentLayoutInd;
		}
		/// <summary>
		/// Adds one row for a symbol that is included in part lists; other symbols are skipped.
		/// Each column is filled from, in order, the composed hose ID, the symbol's model data,
		/// then its design data; a property that can't be read becomes an empty string, and a
		/// column found in neither stays DBNull.
		/// </summary>
		private void ReadSymbolData(Entity Symbol)
		{
			if (oSymbolProperty.IsIncludedinPartList(Symbol))
			{
				string ScopeOfSupplyID;
				HyDrawSystem.Component oSymbol = new HyDrawSystem.Component();
				object obj = oSymbol;
				oSymbolProperty.ReadData(Symbol, ref obj);
				oSymbol = (HyDrawSystem.Component) obj;
				ScopeOfSupplyID = string.Empty;
				// The assembly ID is optional; when present it prefixes the hose ID, e.g. assembly
				// 5, separator "." and item 12A give "5.12A".
				if (oSymbol.Symbol.AssemblyID != null)
				{
					ScopeOfSupplyID = Conversions.ToString(oSymbol.Symbol.AssemblyID.Value);
				}
				if (HoseListTable != null)
				{
					var oRow = HoseListTable.NewRow();
					int i;
					var loopTo = HoseListTable.Columns.Count - 1;
					for (i = 0; i <= loopTo; i++)
					{
						if (Operators.CompareString(HoseListTable.Columns[i].ColumnName.ToUpperInvariant(), "HOSEID", false) == 0)
						{
							if (Operators.CompareString(ScopeOfSupplyID, string.Empty, false) == 0)
							{
								oRow[i] = oSymbol.Symbol.ItemID.Value;
							}
							else
							{
								oRow[i] = ScopeOfSupplyID + AssemblyIDSeparator + oSymbol.Symbol.ItemID.Value;
							}
						}
						else if (oSymbol.ModelData.get_PropertyExists(HoseListTable.Columns[i].ColumnName))
						{
							try
							{
								oRow[i] = oSymbol.ModelData[HoseListTable.Columns[i].ColumnName].Value;
							}
							catch (Exception)
							{
								oRow[i] = string.Empty;
							}
						}
						else if (oSymbol.DesignData.get_PropertyExists(HoseListTable.Columns[i].ColumnName))
						{
							try
							{
								oRow[i] = oSymbol.DesignData[HoseListTable.Columns[i].ColumnName].Value;
							}
							catch (Exception)
							{
								oRow[i] = string.Empty;
							}
						}
					}
					// Every row starts as a single item; the grouping passes raise the count.
					if (isQuantityIncludes)
					{
						oRow["Quantity"] = "1";
					}
					else if (isGroupIdentical)
					{
						oRow["DublicateStatus"] = "True";
					}
					// Handle value as decimal text, e.g. "Key1234"; isChildEntity parses it back
					// into a handle.
					oRow["Name"] = "Key" + Symbol.ObjectId.Handle.Value.ToString();
					// Added once, on the first included symbol, so it ends up as the last table
					// column after Name.
					if (!HoseListTable.Columns.Contains("AssemblyID"))
					{
						HoseListTable.Columns.Add("AssemblyID");
					}
					// Stored with the separator appended, e.g. "5.", so the grouping passes can
					// strip it as a prefix from item numbers such as "5.12A".
					if (Operators.CompareString(ScopeOfSupplyID, string.Empty, false) != 0)
					{
						oRow["AssemblyID"] = ScopeOfSupplyID + AssemblyIDSeparator;
					}
					else
					{
						oRow["AssemblyID"] = string.Empty;
					}
					HoseListTable.Rows.Add(oRow);
				}
			}
		}
		/// <summary>
		/// Groups rows by item number prefix and equal, non-empty ModelCode rather than
		/// IsIdenticalHose, counting duplicates in Quantity and marking them "NA". Does nothing
		/// when the table has no ModelCode column.
		/// </summary>
		public void NamingFormatOption1()
		{
			if (!HoseListTable.Columns.Contains("ModelCode"))
			{
				return;
			}
			short i, j;
			string PrefixPart = string.Empty;
			string NumberPart = string.Empty;
			int loopTo = (short) HoseListTable.Rows.Count - 1;
			for (i = 0; i <= loopTo; i++)
			{
				if (Operators.ConditionalCompareObjectNotEqual(HoseListTable.Rows[i]["Quantity"], "NA", false))
				{
					HoseListTable.Rows[i]["Quantity"] = 1;
					if (isItemNoInNumberAlphabetForm(Conversions.ToString(HoseListTable.Rows[i][0]), ref PrefixPart, ref NumberPart))
					{
						string ComparePrefix = PrefixPart;
						int loopTo1 = (short) HoseListTable.Rows.Count - 1;
						for (j = (short) (i + 1); j <= loopTo1; j++)
						{
							if (!(Operators.CompareString(HoseListTable.Rows[j]["Quantity"].ToString(), "NA", false) == 0))
							{
								if (isItemNoInNumberAlphabetForm(Conversions.ToString(HoseListTable.Rows[j][0]), ref PrefixPart, ref NumberPart))
								{
									if (Operators.CompareString(Strings.UCase(ComparePrefix), Strings.UCase(PrefixPart), false) == 0)
									{
										if (!(Operators.CompareString(HoseListTable.Rows[i]["ModelCode"].ToString().Trim(), "", false) == 0) & !(Operators.CompareString(HoseListTable.Rows[j]["ModelCode"].ToString().Trim(), "", false) == 0))
										{
											if (Operators.CompareString(HoseListTable.Rows[i]["ModelCode"].ToString().Trim(), HoseListTable.Rows[j]["ModelCode"].ToString().Trim(), false) == 0)
											{
												HoseListTable.Rows[i]["Quantity"] = Operators.AddObject(HoseListTable.Rows[i]["Quantity"], 1);
												HoseListTable.Rows[j]["Quantity"] = "NA";
												HoseListTable.Rows[i]["HoseID"] = ComparePrefix;
											}
										}
									}
								}
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Grouping pass for item numbers made of a number followed by letters. For each row not
		/// yet absorbed it sets Quantity to 1, strips the assembly prefix and splits off the part
		/// up to the last digit; each later row with the same assembly, the same part ignoring case
		/// and IsIdenticalHose adds one to the count, becomes "NA" and has its Name appended after
		/// ";". With assembly "5.", items "5.12A" and "5.12B" give one row with Quantity 2 and
		/// HoseID "5.12".
		/// </summary>
		public void HoseNamingFormat1()
		{
			short i, j;
			string ComparePrefix;
			string compareAssemblyID;
			string compareItemNo;
			string PrefixPart = string.Empty;
			string NumberPart = string.Empty;
			int loopTo = (short) HoseListTable.Rows.Count - 1;
			for (i = 0; i <= loopTo; i++)
			{
				if (Operators.ConditionalCompareObjectNotEqual(HoseListTable.Rows[i]["Quantity"], "NA", false))
				{
					HoseListTable.Rows[i]["Quantity"] = 1;
					compareAssemblyID = Conversions.ToString(HoseListTable.Rows[i]["AssemblyID"]);
					compareItemNo = Conversions.ToString(HoseListTable.Rows[i][0]);
					// Strips the assembly prefix so only the item part is split; "5.12A" with "5."
					// becomes "12A".
					if (Operators.CompareString(compareAssemblyID.Trim(), "", false) != 0)
					{
						if (compareItemNo.Trim().StartsWith(compareAssemblyID))
						{
							compareItemNo = compareItemNo.Replace(compareAssemblyID, "");
						}
					}
					if (isItemNoInNumberAlphabetForm(compareItemNo, ref PrefixPart, ref NumberPart))
					{
						string newAssemblyID;
						string newItemNo;
						ComparePrefix = PrefixPart;
						int loopTo1 = (short) HoseListTable.Rows.Count - 1;
						for (j = (short) (i + 1); j <= loopTo1; j++)
						{
							// Rows already absorbed are skipped.
							if (Operators.CompareString(HoseListTable.Rows[j]["Quantity"].ToString(), "NA", false) == 0)
							{
							}
							else
							{
								newAssemblyID = Conversions.ToString(HoseListTable.Rows[j]["AssemblyID"]);
								// Hoses in different assemblies are never merged; the comparison
								// ignores case.
								if (Operators.CompareString(compareAssemblyID.ToUpperInvariant(), newAssemblyID.ToUpperInvariant(), false) == 0)
								{
									newItemNo = Conversions.ToString(HoseListTable.Rows[j][0]);
									if (Operators.CompareString(newAssemblyID.Trim(), "", false) != 0)
									{
										if (newItemNo.Trim().StartsWith(newAssemblyID))
										{
											newItemNo = newItemNo.Replace(newAssemblyID, "");
										}
									}
									if (isItemNoInNumberAlphabetForm(newItemNo, ref PrefixPart, ref NumberPart))
									{
										if (Operators.CompareString(Strings.UCase(ComparePrefix), Strings.UCase(PrefixPart), false) == 0)
										{
											if (IsIdenticalHose(HoseListTable.Rows[i], HoseListTable.Rows[j]))
											{
												HoseListTable.Rows[i]["Quantity"] = Operators.AddObject(HoseListTable.Rows[i]["Quantity"], 1);
												HoseListTable.Rows[j]["Quantity"] = "NA";
												if (Operators.CompareString(compareAssemblyID.Trim(), "", false) != 0)
												{
													HoseListTable.Rows[i]["HoseID"] = compareAssemblyID + ComparePrefix;
												}
												else
												{
													HoseListTable.Rows[i]["HoseID"] = ComparePrefix;
												}
												HoseListTable.Rows[i]["Name"] = HoseListTable.Rows[i]["Name"] + ";" + HoseListTable.Rows[j]["Name"];
											}
										}
									}
								}
							}
						}
					}
					else if (isChildEntity(Conversions.ToString(HoseListTable.Rows[i]["Name"])))
					{
						int loopTo2 = (int) Conversion.Val(HoseListTable.Rows.Count - 1);
						for (j = (short) (i + 1); j <= loopTo2; j++)
						{
							if (Operators.CompareString(HoseListTable.Rows[j]["Quantity"].ToString(), "NA", false) != 0)
							{
								string newAssemblyID = Conversions.ToString(HoseListTable.Rows[j]["AssemblyID"]);
								if (isChildEntity(Conversions.ToString(HoseListTable.Rows[j]["Name"])))
								{
									if (Operators.CompareString(compareAssemblyID.ToUpperInvariant(), newAssemblyID.ToUpperInvariant(), false) == 0)
									{
										if (IsIdenticalHose(HoseListTable.Rows[i], HoseListTable.Rows[j]))
										{
											HoseListTable.Rows[i]["Quantity"] = Operators.AddObject(HoseListTable.Rows[i]["Quantity"], 1);
											HoseListTable.Rows[j]["Quantity"] = "NA";
											if (Operators.CompareString(compareAssemblyID.Trim(), "", false) != 0)
											{
												HoseListTable.Rows[i]["HoseID"] = compareAssemblyID + compareItemNo;
											}
											else
											{
												HoseListTable.Rows[i]["HoseID"] = compareItemNo;
											}
											HoseListTable.Rows[i]["Name"] = HoseListTable.Rows[i]["Name"] + ";" + HoseListTable.Rows[j]["Name"];
										}
									}
								}
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Turns a Name value back into a handle and asks SymbolProperty whether that entity is a
		/// child entity. "Key1234_2" becomes "1234": the prefix goes, only the text before the last
		/// underscore is kept, and it is read as a decimal long for the Handle.
		/// </summary>
		private bool isChildEntity(string EntityHandleValue)
		{
			if (EntityHandleValue.Contains("Key"))
			{
				EntityHandleValue = EntityHandleValue.Replace("Key", "");
			}
			if (EntityHandleValue.Contains("_"))
			{
				EntityHandleValue = EntityHandleValue.Remove(EntityHandleValue.LastIndexOf("_"));
			}
			return oSymbolProperty.IsChildEntity(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.GetObjectId(false, new Autodesk.AutoCAD.DatabaseServices.Handle(Conversions.ToLong(EntityHandleValue)), 0));
		}
		/// <summary>
		/// Same as NamingFormatOption1 but with the prefix taken before a single ".", e.g. "12.3"
		/// gives "12".
		/// </summary>
		public void NamingFormatOption2()
		{
			if (!HoseListTable.Columns.Contains("ModelCode"))
			{
				return;
			}
			short i, j;
			string PrefixPart = string.Empty;
			string NumberPart = string.Empty;
			int loopTo = (short) HoseListTable.Rows.Count - 1;
			for (i = 0; i <= loopTo; i++)
			{
				if (Operators.ConditionalCompareObjectNotEqual(HoseListTable.Rows[i]["Quantity"], "NA", false))
				{
					HoseListTable.Rows[i]["Quantity"] = 1;
					if (isItemNoInNamingFormat2(Conversions.ToString(HoseListTable.Rows[i][0]), ref PrefixPart, ref NumberPart))
					{
						string ComparePrefix = PrefixPart;
						int loopTo1 = (short) HoseListTable.Rows.Count - 1;
						for (j = (short) (i + 1); j <= loopTo1; j++)
						{
							if (!(Operators.CompareString(HoseListTable.Rows[j]["Quantity"].ToString(), "NA", false) == 0))
							{
								if (isItemNoInNamingFormat2(Conversions.ToString(HoseListTable.Rows[j][0]), ref PrefixPart, ref NumberPart))
								{
									if (Operators.CompareString(Strings.UCase(ComparePrefix), Strings.UCase(PrefixPart), false) == 0)
									{
										if (!(Operators.CompareString(HoseListTable.Rows[i]["ModelCode"].ToString().Trim(), "", false) == 0) & !(Operators.CompareString(HoseListTable.Rows[j]["ModelCode"].ToString().Trim(), "", false) == 0))
										{
											if (Operators.CompareString(HoseListTable.Rows[i]["ModelCode"].ToString().Trim(), HoseListTable.Rows[j]["ModelCode"].ToString().Trim(), false) == 0)
											{
												HoseListTable.Rows[i]["Quantity"] = Operators.AddObject(HoseListTable.Rows[i]["Quantity"], 1);
												HoseListTable.Rows[j]["Quantity"] = "NA";
												HoseListTable.Rows[i]["HoseID"] = ComparePrefix;
											}
										}
									}
								}
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Grouping pass for item numbers of the form prefix.suffix. It runs like HoseNamingFormat1
		/// but splits with isItemNoInNamingFormat2, so "5.12.1" and "5.12.2" in assembly "5." strip
		/// to "12.1" and "12.2" and, when identical, merge under HoseID "5.12" with Quantity 2.
		/// </summary>
		public void HoseNamingFormat2()
		{
			short i, j;
			string ComparePrefix;
			string compareAssemblyID;
			string compareItemNo;
			string PrefixPart = string.Empty;
			string NumberPart = string.Empty;
			int loopTo = (short) HoseListTable.Rows.Count - 1;
			for (i = 0; i <= loopTo; i++)
			{
				if (Operators.ConditionalCompareObjectNotEqual(HoseListTable.Rows[i]["Quantity"], "NA", false))
				{
					HoseListTable.Rows[i]["Quantity"] = 1;
					compareAssemblyID = Conversions.ToString(HoseListTable.Rows[i]["AssemblyID"]);
					compareItemNo = Conversions.ToString(HoseListTable.Rows[i][0]);
					if (Operators.CompareString(compareAssemblyID.Trim(), "", false) != 0)
					{
						if (compareItemNo.Trim().StartsWith(compareAssemblyID))
						{
							compareItemNo = compareItemNo.Replace(compareAssemblyID, "");
						}
					}
					if (isItemNoInNamingFormat2(compareItemNo, ref PrefixPart, ref NumberPart))
					{
						string newAssemblyID;
						string newItemNo;
						ComparePrefix = PrefixPart;
						int loopTo1 = (short) HoseListTable.Rows.Count - 1;
						for (j = (short) (i + 1); j <= loopTo1; j++)
						{
							if (Operators.CompareString(HoseListTable.Rows[j]["Quantity"].ToString(), "NA", false) == 0)
							{
							}
							else
							{
								newAssemblyID = Conversions.ToString(HoseListTable.Rows[j]["AssemblyID"]);
								if (Operators.CompareString(compareAssemblyID.ToUpperInvariant(), newAssemblyID.ToUpperInvariant(), false) == 0)
								{
									newItemNo = Conversions.ToString(HoseListTable.Rows[j][0]);
									if (Operators.CompareString(newAssemblyID.Trim(), "", false) != 0)
									{
										if (newItemNo.Trim().StartsWith(newAssemblyID))
										{
											newItemNo = newItemNo.Replace(newAssemblyID, "");
										}
									}
									if (isItemNoInNamingFormat2(newItemNo, ref PrefixPart, ref NumberPart))
									{
										if (Operators.CompareString(Strings.UCase(ComparePrefix), Strings.UCase(PrefixPart), false) == 0)
										{
											if (IsIdenticalHose(HoseListTable.Rows[i], HoseListTable.Rows[j]))
											{
												HoseListTable.Rows[i]["Quantity"] = Operators.AddObject(HoseListTable.Rows[i]["Quantity"], 1);
												HoseListTable.Rows[j]["Quantity"] = "NA";
												if (Operators.CompareString(compareAssemblyID.Trim(), "", false) != 0)
												{
													HoseListTable.Rows[i]["HoseID"] = compareAssemblyID + ComparePrefix;
												}
												else
												{
													HoseListTable.Rows[i]["HoseID"] = ComparePrefix;
												}
											}
										}
									}
								}
							}
						}
					}
					else if (isChildEntity(Conversions.ToString(HoseListTable.Rows[i]["Name"])))
					{
						int loopTo2 = (int) Conversion.Val(HoseListTable.Rows.Count - 1);
						for (j = (short) (i + 1); j <= loopTo2; j++)
						{
							if (Operators.CompareString(HoseListTable.Rows[j]["Quantity"].ToString(), "NA", false) != 0)
							{
								string newAssemblyID = Conversions.ToString(HoseListTable.Rows[j]["AssemblyID"]);
								if (isChildEntity(Conversions.ToString(HoseListTable.Rows[j]["Name"])))
								{
									if (Operators.CompareString(compareAssemblyID.ToUpperInvariant(), newAssemblyID.ToUpperInvariant(), false) == 0)
									{
										if (IsIdenticalHose(HoseListTable.Rows[i], HoseListTable.Rows[j]))
										{
											HoseListTable.Rows[i]["Quantity"] = Operators.AddObject(HoseListTable.Rows[i]["Quantity"], 1);
											HoseListTable.Rows[j]["Quantity"] = "NA";
											if (Operators.CompareString(compareAssemblyID.Trim(), "", false) != 0)
											{
												HoseListTable.Rows[i]["HoseID"] = compareAssemblyID + compareItemNo;
											}
											else
											{
												HoseListTable.Rows[i]["HoseID"] = compareItemNo;
											}
											HoseListTable.Rows[i]["Name"] = HoseListTable.Rows[i]["Name"] + ";" + HoseListTable.Rows[j]["Name"];
										}
									}
								}
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Same as NamingFormatOption1 but with the prefix taken before a single "-", e.g. "12-3"
		/// gives "12".
		/// </summary>
		public void NamingFormatOption3()
		{
			if (!HoseListTable.Columns.Contains("ModelCode"))
			{
				return;
			}
			short i, j;
			string CompareAssemblyID;
			string PrefixPart = string.Empty;
			string NumberPart = string.Empty;
			CompareAssemblyID = string.Empty;
			int loopTo = (short) HoseListTable.Rows.Count - 1;
			for (i = 0; i <= loopTo; i++)
			{
				if (Operators.ConditionalCompareObjectNotEqual(HoseListTable.Rows[i]["Quantity"], "NA", false))
				{
					HoseListTable.Rows[i]["Quantity"] = 1;
					if (isItemNoInNamingFormat3(Conversions.ToString(HoseListTable.Rows[i][0]), ref PrefixPart, ref NumberPart))
					{
						string ComparePrefix = PrefixPart;
						int loopTo1 = (short) HoseListTable.Rows.Count - 1;
						for (j = (short) (i + 1); j <= loopTo1; j++)
						{
							if (!(Operators.CompareString(HoseListTable.Rows[j]["Quantity"].ToString(), "NA", false) == 0))
							{
								if (isItemNoInNamingFormat3(Conversions.ToString(HoseListTable.Rows[j][0]), ref PrefixPart, ref NumberPart))
								{
									if (Operators.CompareString(Strings.UCase(ComparePrefix), Strings.UCase(PrefixPart), false) == 0)
									{
										if (!(Operators.CompareString(HoseListTable.Rows[i]["ModelCode"].ToString().Trim(), "", false) == 0) & !(Operators.CompareString(HoseListTable.Rows[j]["ModelCode"].ToString().Trim(), "", false) == 0))
										{
											if (Operators.CompareString(HoseListTable.Rows[i]["ModelCode"].ToString().Trim(), HoseListTable.Rows[j]["ModelCode"].ToString().Trim(), false) == 0)
											{
												HoseListTable.Rows[i]["Quantity"] = Operators.AddObject(HoseListTable.Rows[i]["Quantity"], 1);
												HoseListTable.Rows[j]["Quantity"] = "NA";
												HoseListTable.Rows[i]["HoseID"] = ComparePrefix;
											}
										}
									}
								}
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Dash counterpart of HoseNamingFormat2: "12-1" and "12-2" in the same assembly with
		/// identical data merge into one row with HoseID "12" and Quantity 2.
		/// </summary>
		public void HoseNamingFormat3()
		{
			short i, j;
			string ComparePrefix;
			string compareAssemblyID;
			string PrefixPart = string.Empty;
			string NumberPart = string.Empty;
			var CompareItemNo = string.Empty;
			int loopTo = (short) HoseListTable.Rows.Count - 1;
			for (i = 0; i <= loopTo; i++)
			{
				if (Operators.ConditionalCompareObjectNotEqual(HoseListTable.Rows[i]["Quantity"], "NA", false))
				{
					HoseListTable.Rows[i]["Quantity"] = 1;
					compareAssemblyID = Conversions.ToString(HoseListTable.Rows[i]["AssemblyID"]);
					CompareItemNo = Conversions.ToString(HoseListTable.Rows[i][0]);
					if (Operators.CompareString(compareAssemblyID.Trim(), "", false) != 0)
					{
						if (CompareItemNo.Trim().StartsWith(compareAssemblyID))
						{
							CompareItemNo = CompareItemNo.Replace(compareAssemblyID, "");
						}
					}
					if (isItemNoInNamingFormat3(CompareItemNo, ref PrefixPart, ref NumberPart))
					{
						string newAssemblyID;
						string newItemNo;
						ComparePrefix = PrefixPart;
						int loopTo1 = (short) HoseListTable.Rows.Count - 1;
						for (j = (short) (i + 1); j <= loopTo1; j++)
						{
							if (Operators.CompareString(HoseListTable.Rows[j]["Quantity"].ToString(), "NA", false) == 0)
							{
							}
							else
							{
								newAssemblyID = Conversions.ToString(HoseListTable.Rows[j]["AssemblyID"]);
								if (Operators.CompareString(compareAssemblyID.ToUpperInvariant(), newAssemblyID.ToUpperInvariant(), false) == 0)
								{
									newItemNo = Conversions.ToString(HoseListTable.Rows[j][0]);
									if (Operators.CompareString(newAssemblyID.Trim(), "", false) != 0)
									{
										if (newItemNo.Trim().StartsWith(newAssemblyID))
										{
											newItemNo = newItemNo.Replace(newAssemblyID, "");
										}
									}
									if (isItemNoInNamingFormat3(newItemNo, ref PrefixPart, ref NumberPart))
									{
										if (Operators.CompareString(Strings.UCase(ComparePrefix), Strings.UCase(PrefixPart), false) == 0)
										{
											if (IsIdenticalHose(HoseListTable.Rows[i], HoseListTable.Rows[j]))
											{
												HoseListTable.Rows[i]["Quantity"] = Operators.AddObject(HoseListTable.Rows[i]["Quantity"], 1);
												HoseListTable.Rows[j]["Quantity"] = "NA";
												if (Operators.CompareString(compareAssemblyID.Trim(), "", false) != 0)
												{
													HoseListTable.Rows[i]["HoseID"] = compareAssemblyID + ComparePrefix;
												}
												else
												{
													HoseListTable.Rows[i]["HoseID"] = ComparePrefix;
												}
											}
										}
									}
								}
							}
						}
					}
					else if (isChildEntity(Conversions.ToString(HoseListTable.Rows[i]["Name"])))
					{
						int loopTo2 = (short) HoseListTable.Rows.Count - 1;
						for (j = (short) (i + 1); j <= loopTo2; j++)
						{
							if (Operators.CompareString(HoseListTable.Rows[j]["Quantity"].ToString(), "NA", false) != 0)
							{
								string newAssemblyID = Conversions.ToString(HoseListTable.Rows[j]["AssemblyID"]);
								if (isChildEntity(Conversions.ToString(HoseListTable.Rows[j]["Name"])))
								{
									if (Operators.CompareString(compareAssemblyID.ToUpperInvariant(), newAssemblyID.ToUpperInvariant(), false) == 0)
									{
										if (IsIdenticalHose(HoseListTable.Rows[i], HoseListTable.Rows[j]))
										{
											HoseListTable.Rows[i]["Quantity"] = Operators.AddObject(HoseListTable.Rows[i]["Quantity"], 1);
											HoseListTable.Rows[j]["Quantity"] = "NA";
											if (Operators.CompareString(compareAssemblyID.Trim(), "", false) != 0)
											{
												HoseListTable.Rows[i]["HoseID"] = compareAssemblyID + CompareItemNo;
											}
											else
											{
												HoseListTable.Rows[i]["HoseID"] = CompareItemNo;
											}
											HoseListTable.Rows[i]["Name"] = HoseListTable.Rows[i]["Name"] + ";" + HoseListTable.Rows[j]["Name"];
										}
									}
								}
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Groups rows whose item numbers in column 0 are exactly equal and whose hoses are
		/// identical; the first row keeps its item number as HoseID and counts the rest. This is
		/// the pass for item IDs with no separator or count, where there is no prefix to split.
		/// </summary>
		public void HoseNamingFormat4()
		{
			short i, j;
			string ComparePrefix;
			string PrefixPart = string.Empty;
			string NumberPart = string.Empty;
			ComparePrefix = string.Empty;
			int loopTo = (short) HoseListTable.Rows.Count - 1;
			for (i = 0; i <= loopTo; i++)
			{
				if (Operators.ConditionalCompareObjectNotEqual(HoseListTable.Rows[i]["Quantity"], "NA", false))
				{
					HoseListTable.Rows[i]["Quantity"] = 1;
					ComparePrefix = Conversions.ToString(HoseListTable.Rows[i][0]);
					int loopTo1 = (short) HoseListTable.Rows.Count - 1;
					for (j = (short) (i + 1); j <= loopTo1; j++)
					{
						if (!(Operators.CompareString(HoseListTable.Rows[j]["Quantity"].ToString(), "NA", false) == 0))
						{
							PrefixPart = Conversions.ToString(HoseListTable.Rows[j][0]);
							if (Operators.ConditionalCompareObjectEqual(HoseListTable.Rows[i][0], HoseListTable.Rows[j][0], false))
							{
								if (IsIdenticalHose(HoseListTable.Rows[i], HoseListTable.Rows[j]))
								{
									HoseListTable.Rows[i]["Quantity"] = Operators.AddObject(HoseListTable.Rows[i]["Quantity"], 1);
									HoseListTable.Rows[j]["Quantity"] = "NA";
									HoseListTable.Rows[i]["HoseID"] = HoseListTable.Rows[i][0];
								}
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Groups any rows with equal, non-empty ModelCode whatever their item numbers, writes the
		/// count to Quantity and copies column 0 into ItemID.
		/// </summary>
		public void NamingFormatOption4()
		{
			if (!HoseListTable.Columns.Contains("ModelCode"))
			{
				return;
			}
			short i, j;
			int loopTo = (short) HoseListTable.Rows.Count - 1;
			for (i = 0; i <= loopTo; i++)
			{
				if (Operators.ConditionalCompareObjectNotEqual(HoseListTable.Rows[i]["Quantity"], "NA", false))
				{
					HoseListTable.Rows[i]["Quantity"] = 1;
					int loopTo1 = (short) HoseListTable.Rows.Count - 1;
					for (j = (short) (i + 1); j <= loopTo1; j++)
					{
						if (!(Operators.CompareString(HoseListTable.Rows[j]["Quantity"].ToString(), "NA", false) == 0))
						{
							if (!(Operators.CompareString(HoseListTable.Rows[i]["ModelCode"].ToString().Trim(), "", false) == 0) & !(Operators.CompareString(HoseListTable.Rows[j]["ModelCode"].ToString().Trim(), "", false) == 0))
							{
								if (Operators.CompareString(HoseListTable.Rows[i]["ModelCode"].ToString().Trim(), HoseListTable.Rows[j]["ModelCode"].ToString().Trim(), false) == 0)
								{
									HoseListTable.Rows[i]["Quantity"] = Operators.AddObject(HoseListTable.Rows[i]["Quantity"], 1);
									HoseListTable.Rows[j]["Quantity"] = "NA";
									HoseListTable.Rows[i]["ItemID"] = HoseListTable.Rows[i][0];
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Returns true only when the trimmed item number splits on "." into exactly two parts,
		/// handing back the trimmed parts: "12.3" gives "12" and "3", while "12" and "1.2.3" give
		/// false. Part1 and Part2 are left untouched on false.
		/// </summary>
		private bool isItemNoInNamingFormat2(string ItemNo, ref string Part1, ref string Part2)
		{
			bool ItemNoInNamingFormat2 = false;
			if (Operators.CompareString(Strings.Trim(ItemNo), "", false) == 0)
			{
				return ItemNoInNamingFormat2;
			}
			object Parts = Strings.Split(Strings.Trim(ItemNo), ".", -1, CompareMethod.Binary);
			if (Operators.ConditionalCompareObjectEqual(Information.UBound((Array) Parts, 1), 1, false))
			{
				Part1 = Strings.Trim(Conversions.ToString(NewLateBinding.LateIndexGet(Parts, new object[] {
					0
				}, null)));
				Part2 = Strings.Trim(Conversions.ToString(NewLateBinding.LateIndexGet(Parts, new object[] {
					1
				}, null)));
				return true;
			}
			return ItemNoInNamingFormat2;
		}
		/// <summary>
		/// Dash counterpart: "12-3" gives "12" and "3"; anything without exactly one "-" gives
		/// false.
		/// </summary>
		private bool isItemNoInNamingFormat3(string ItemNo, ref string Part1, ref string Part2)
		{
			bool ItemNoInNamingFormat3 = false;
			if (Operators.CompareString(Strings.Trim(ItemNo), "", false) == 0)
			{
				return ItemNoInNamingFormat3;
			}
			object Parts = Strings.Split(Strings.Trim(ItemNo), "-", -1, CompareMethod.Binary);
			if (Operators.ConditionalCompareObjectEqual(Information.UBound((Array) Parts, 1), 1, false))
			{
				Part1 = Strings.Trim(Conversions.ToString(NewLateBinding.LateIndexGet(Parts, new object[] {
					0
				}, null)));
				Part2 = Strings.Trim(Conversions.ToString(NewLateBinding.LateIndexGet(Parts, new object[] {
					1
				}, null)));
				return true;
			}
			return ItemNoInNamingFormat3;
		}
		/// <summary>
		/// Splits at the last digit: Part1 is everything up to and including it, Part2 the rest,
		/// and the result is true only if both are non-blank. "12A" gives "12" and "A" (true); "12"
		/// gives "12" and "" (false); "AB" has no digit and gives "AB" and "" (false). The parts
		/// are written even when the result is false.
		/// </summary>
		private bool isItemNoInNumberAlphabetForm(string ItemNo, ref string Part1, ref string Part2)
		{
			short i;
			short Loc = 0;
			int loopTo = (short) Strings.Len(ItemNo);
			// Mid is 1-based, so i counts down from the length to 1 and Loc ends as the 1-based
			// position of the last digit, which is also the Substring length for Part1.
			for (i = (short) loopTo; i >= 1; i += -1)
			{
				if (IsNumeric(Strings.Mid(ItemNo, i, 1)))
				{
					Loc = i;
					break;
				}
			}
			if (Loc == 0)
			{
				Part1 = ItemNo;
				Part2 = "";
			}
			else
			{
				Part1 = ItemNo.Substring(0, Loc);
				Part2 = ItemNo.Substring(Loc);
			}
			if (Operators.CompareString(Strings.Trim(Part1), "", false) == 0 | Operators.CompareString(Strings.Trim(Part2), "", false) == 0)
			{
				return false;
			}
			return true;
		}
		/// <summary>
		/// Two rows count as the same hose unless some format column other than Quantity and HoseID
		/// holds non-empty, different trimmed values in both. A blank on either side counts as a
		/// match, so "10" and "" agree while "10" and "12" don't.
		/// </summary>
		private bool IsIdenticalHose(System.Data.DataRow Row1, System.Data.DataRow Row2)
		{
			int i;
			string InternalName;
			int loopTo = (int) Conversion.Val(selectedColumns.Length - 1);
			for (i = 0; i <= loopTo; i++)
			{
				InternalName = selectedColumns[i].InternalName;
				if (!(Operators.CompareString(InternalName.ToUpperInvariant(), "QUANTITY", false) == 0) & !(Operators.CompareString(InternalName.ToUpperInvariant(), "HOSEID", false) == 0) && !(Operators.CompareString(Row1[InternalName].ToString(), "", false) == 0) & !(Operators.CompareString(Row2[InternalName].ToString(), "", false) == 0) && Operators.CompareString(Row1[InternalName].ToString().Trim(), Row2[InternalName].ToString().Trim(), false) != 0)
				{
					return false;
				}
			}
			return true;
		}
		/// <summary>
		/// Scans rows after position by column 0 text: with lessthan it returns i + 1 for the first
		/// smaller value, otherwise i - 1 for the first larger one, and 1 when nothing qualifies.
		/// For column 0 values "1", "7", "3", position 0 and value "5" with lessthan, row 2 is the
		/// first smaller one and 3 is returned.
		/// </summary>
		private int FindPosition(string value, bool lessthan, int position)
		{
			int i;
			int loopTo = (int) Conversion.Val(HoseListTable.Rows.Count - 1);
			for (i = position + 1; i <= loopTo; i++)
			{
				if (lessthan)
				{
					if (Operators.CompareString(HoseListTable.Rows[i][0].ToString(), value, false) < 0)
					{
						return i + 1;
					}
				}
				else if (Operators.CompareString(HoseListTable.Rows[i][0].ToString(), value, false) > 0)
				{
					return i - 1;
				}
			}
			return 1;
		}
		/// <summary>
		/// Removes the rows the grouping passes marked "NA", last to first so indexes stay valid.
		/// </summary>
		private void RemoveDublicateRow()
		{
			int i;
			for (i = HoseListTable.Rows.Count - 1; i >= 0; i += -1)
			{
				if (Operators.ConditionalCompareObjectEqual(HoseListTable.Rows[i]["Quantity"], "NA", false))
				{
					HoseListTable.Rows.RemoveAt(i);
				}
			}
		}
		/// <summary>
		/// Runs the build and moves to the review step. It refuses without a format, locks the
		/// first step's buttons, builds HoseListTable, then copies it into DataGridHoseList: units
		/// go into headers or into the cells, and alignment and letter case follow the format,
		/// before the rows are sorted by item ID. Finally it swaps PanelTop for a resizable
		/// PanelBottom and points Accept and Cancel at Insert and the bottom Cancel.
		/// </summary>
		private void ButtNext_Click(object sender, EventArgs e)
		{
			if (Operators.CompareString(cmbFormats.Text, string.Empty, false) == 0)
			{
				Interaction.MsgBox(resManager.GetString("SelectHoseListFormat"), MsgBoxStyle.OkOnly, this.Text);
				return;
			}
			ButtNext.Enabled = false;
			ButtTopCancel.Enabled = false;
			// Lets pending window messages run so the disabled buttons repaint before the long
			// build starts.
			System.Windows.Forms.Application.DoEvents();
			System.Windows.Forms.Application.DoEvents();
			System.Windows.Forms.Application.DoEvents();
			SelectionType selMode = default;
			bool UserCancelled = false;
			CreateHoseList(selMode, ChkGroupIdentical.Checked, UserCancelled);
			if (UserCancelled)
			{
				ButtNext.Enabled = true;
				lblStatus.Visible = false;
				ButtTopCancel.Enabled = true;
				return;
			}
			if (HoseListTable == null)
			{
				ButtNext.Enabled = true;
				lblStatus.Visible = false;
				ButtTopCancel.Enabled = true;
				return;
			}
			// An empty result keeps the user on the first step with the buttons re-enabled.
			if (HoseListTable.Rows.Count == 0)
			{
				Interaction.MsgBox(resManager.GetString("ThereIsNohoseInTheSpecifiedSelection"), MsgBoxStyle.OkOnly, this.Text);
				ButtNext.Enabled = true;
				lblStatus.Visible = false;
				ButtTopCancel.Enabled = true;
				return;
			}
			ComponentData oObject;
			oObject = new ComponentData();
			DataGridHoseList.Columns.Clear();
			Settings oAppSettings = new Settings();
			oAppSettings = CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument);
			var oHyUnit = new HyDrawUnits(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, false);
			var oCategories = oHyUnit.Categories;
			string PrimaryUnit;
			int CategoryID;
			for (int i = 0, loopTo = HoseListTable.Columns.Count - 1; i <= loopTo; i++)
			{
				PrimaryUnit = string.Empty;
				string UnitName = string.Empty;
				// The unit category comes from the design property table or the model property
				// table, whichever owns the name; a category of 0 or below means no unit.
				if (!oObject.IsDesignProperty(HoseListTable.Columns[i].ColumnName))
				{
					CategoryID = oObject.GetPropertyUnitCategoryID(HoseListTable.Columns[i].ColumnName);
				}
				else
				{
					CategoryID = oObject.GetDesignPropertyUnitCategoryID(HoseListTable.Columns[i].ColumnName);
				}
				if (CategoryID > 0)
				{
					if (oHyUnit.Categories.get_UnitCategoryExistByID(CategoryID))
					{
						// Imperial drawings show the category's imperial primary unit, others the
						// metric one.
						if (oAppSettings.DrawingUnit == Settings.EnumUnitType.kImperial)
						{
							PrimaryUnit = oCategories.get_UnitCategory(CategoryID).PrimaryUnitImperial;
						}
						else
						{
							PrimaryUnit = oCategories.get_UnitCategory(CategoryID).PrimaryUnitMetric;
						}
					}
				}
				if (Operators.CompareString(PrimaryUnit, string.Empty, false) != 0)
				{
					// A unit whose display name can't be found just leaves UnitName empty.
					try
					{
						UnitName = oCategories.get_UnitCategory(CategoryID).get_UnitByInternalName(PrimaryUnit).DisplayName;
					}
					catch (Exception ex)
					{
					}
				}
				if (DataGridHoseList.Columns.Count < i + 1)
				{
					DataGridHoseList.Columns.Add(HoseListTable.Columns[i].ColumnName, HoseListTable.Columns[i].Caption);
				}
				else
				{
					DataGridHoseList.Columns[i].HeaderText = HoseListTable.Columns[i].Caption;
				}
				// At least 120 pixels at 96 DPI, scaled with the screen, e.g. 150 at 120 DPI.
				DataGridHoseList.Columns[i].MinimumWidth = (int) Math.Round(ChangeDimValueAccordingToDPI(120d, this));
				var col = CurrentFormat.Columns;
				for (int j = 0, loopTo1 = col.Length - 1; j <= loopTo1; j++)
				{
					if (Operators.CompareString(col[j].InternalName, DataGridHoseList.Columns[i].Name, false) == 0)
					{
						// Alignment code 0 is left, 1 centre and any other value right, for both
						// header and cells.
						if (Conversions.ToDouble(col[j].IntColAlignment) == 0d)
						{
							DataGridHoseList.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
							DataGridHoseList.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft;
						}
						else if (Conversions.ToDouble(col[j].IntColAlignment) == 1d)
						{
							DataGridHoseList.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
							DataGridHoseList.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
						}
						else
						{
							DataGridHoseList.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
							DataGridHoseList.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight;
						}
					}
				}
				// With HeaderUnit the unit goes into the header, e.g. "Length(mm)"; otherwise it
				// is kept in the column Tag and added to each cell below.
				if (Operators.CompareString(UnitName, string.Empty, false) != 0)
				{
					if (CurrentFormat.HeaderUnit)
					{
						DataGridHoseList.Columns[i].HeaderText = DataGridHoseList.Columns[i].HeaderText + "(" + UnitName.Trim() + ")";
					}
					else
					{
						DataGridHoseList.Columns[i].Tag = UnitName.Trim();
					}
				}
				if (CurrentFormat.UpperCase)
				{
					DataGridHoseList.Columns[i].HeaderText = DataGridHoseList.Columns[i].HeaderText.ToUpperInvariant();
				}
				// Built-in sorting is turned off; the order comes from the item ID sort below and
				// the Up and Down buttons.
				DataGridHoseList.Columns[i].SortMode = DataGridViewColumnSortMode.NotSortable;
			}
			DataGridHoseList.Columns[DataGridHoseList.Columns.Count - 1].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			oObject.Dispose();
			oObject = null;
			oHyUnit = null;
			oCategories = null;
			DataGridHoseList.Rows.Clear();
			for (int i = 0, loopTo2 = HoseListTable.Rows.Count - 1; i <= loopTo2; i++)
			{
				DataGridHoseList.Rows.Add();
				int loopTo3 = HoseListTable.Columns.Count - 1;
				for (int j = 0; j <= loopTo3; j++)
				{
					// Empty values leave the cell null; drawing and export skip null cells.
					if (Operators.CompareString(HoseListTable.Rows[i][j].ToString(), string.Empty, false) != 0)
					{
						if (CurrentFormat.UpperCase)
						{
							// Upper-case formats convert both value and unit, e.g. "25" with unit
							// "mm" becomes "25 (MM)" when units aren't shown in the header.
							if (Conversions.ToBoolean(Operators.AndObject(!CurrentFormat.HeaderUnit, Operators.OrObject(Operators.CompareObjectNotEqual(DataGridHoseList.Columns[j].Tag, null, false), Operators.CompareObjectNotEqual(DataGridHoseList.Columns[j].Tag, string.Empty, false)))))
							{
								DataGridHoseList.Rows[i].Cells[j].Value = HoseListTable.Rows[i][j].ToString().ToUpperInvariant() + " (" + DataGridHoseList.Columns[j].Tag.ToString().ToUpperInvariant() + ")";
							}
							else
							{
								DataGridHoseList.Rows[i].Cells[j].Value = HoseListTable.Rows[i][j].ToString().ToUpperInvariant();
							}
						}
						else if (Conversions.ToBoolean(Operators.AndObject(!CurrentFormat.HeaderUnit, Operators.OrObject(Operators.CompareObjectNotEqual(DataGridHoseList.Columns[j].Tag, null, false), Operators.CompareObjectNotEqual(DataGridHoseList.Columns[j].Tag, string.Empty, false)))))
						{
							DataGridHoseList.Rows[i].Cells[j].Value = HoseListTable.Rows[i][j] + " (" + DataGridHoseList.Columns[j].Tag + ")";
						}
						else
						{
							DataGridHoseList.Rows[i].Cells[j].Value = HoseListTable.Rows[i][j].ToString();
						}
					}
				}
			}
			// The two last columns are Name and AssemblyID, so the last visible format column
			// takes the spare width and the two key columns are hidden.
			DataGridHoseList.Columns[DataGridHoseList.Columns.Count - 3].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			DataGridHoseList.Columns[DataGridHoseList.Columns.Count - 1].Visible = false;
			DataGridHoseList.Columns[DataGridHoseList.Columns.Count - 2].Visible = false;
			if (DataGridHoseList.RowCount > 0)
			{
				ButtInsert.Enabled = true;
				ButtExporttoExcel.Enabled = true;
			}
			// Starts the review with no row selected; the try covers an index that isn't there.
			try
			{
				DataGridHoseList.Rows[0].Selected = false;
			}
			catch (Exception ex)
			{
			}
			// The sort swaps cell values, not row objects, and works on the grid text after any
			// case conversion.
			if (CurrentFormat.Ascending)
			{
				SortRowsHoseIDAscending();
			}
			else
			{
				SortRowsHoseIDDescending();
			}
			PanelBottom.Visible = true;
			PanelTop.Visible = false;
			PanelTop.Dock = System.Windows.Forms.DockStyle.None;
			// The review step is at least 580 scaled pixels wide and tall enough for PanelBottom
			// plus 30 scaled pixels.
			this.MinimumSize = new System.Drawing.Size((int) Math.Round(ChangeDimValueAccordingToDPI(580d, this)), (int) Math.Round(PanelBottom.Height + ChangeDimValueAccordingToDPI(30d, this)));
			this.FormBorderStyle = FormBorderStyle.Sizable;
			this.Width = (int) Math.Round(ChangeDimValueAccordingToDPI(530d, this));
			this.Height = (int) Math.Round(PanelBottom.Height + ChangeDimValueAccordingToDPI(30d, this));
			PanelBottom.Dock = System.Windows.Forms.DockStyle.Fill;
			AcceptButton = ButtInsert;
			CancelButton = ButtCancel;
			lblStatus.Visible = false;
		}



		/// <summary>
		/// True only for text int.TryParse accepts, so "12" and "-3" count while "1.5", "1/2" and
		/// "" do not.
		/// </summary>
		private bool IsNumeric(string Val)
		{
			try
			{
				int output;
				if (int.TryParse(Val, out output))
				{
					return true;
				}
				else
				{
					return false;
				}
			}
			catch (Exception ex)
			{
			}
			return default;
		}
		/// <summary>
		/// Exchange sort by column 0: every pair i &lt; j is compared with
		/// IsItemIDGreaterInPosition and, when row i ranks after row j, all cell values are
		/// swapped. Values pass through ToString, so a null cell moved down comes back as an empty
		/// string. For n rows this makes n(n-1)/2 comparisons.
		/// </summary>
		public void SortRowsHoseIDAscending()
		{
			int i;
			string StringToComapre;
			int j;
			string StringComapreWith;
			int RowCount = DataGridHoseList.RowCount;
			int loopTo = RowCount - 1;
			for (i = 0; i <= loopTo; i++)
			{
				int loopTo1 = RowCount - 1;
				for (j = i + 1; j <= loopTo1; j++)
				{
					try
					{
						StringToComapre = DataGridHoseList.Rows[i].Cells[0].Value.ToString();
					}
					catch (Exception ex)
					{
						StringToComapre = string.Empty;
					}
					try
					{
						StringComapreWith = DataGridHoseList.Rows[j].Cells[0].Value.ToString();
					}
					catch (Exception ex)
					{
						StringComapreWith = string.Empty;
					}
					if (IsItemIDGreaterInPosition(StringToComapre, StringComapreWith))
					{
						string TempString = string.Empty;
						int loopTo2 = DataGridHoseList.Columns.Count - 1;
						for (int k = 0; k <= loopTo2; k++)
						{
							if (DataGridHoseList.Rows[i].Cells[k].Value != null)
							{
								TempString = DataGridHoseList.Rows[i].Cells[k].Value.ToString();
							}
							else
							{
								TempString = string.Empty;
							}
							DataGridHoseList.Rows[i].Cells[k].Value = DataGridHoseList.Rows[j].Cells[k].Value;
							DataGridHoseList.Rows[j].Cells[k].Value = TempString;
						}
					}
				}
			}
		}
		/// <summary>
		/// Descending counterpart of SortRowsHoseIDAscending: the pair is swapped whenever row i
		/// does not rank after row j.
		/// </summary>
		public void SortRowsHoseIDDescending()
		{
			int i;
			string StringToComapre;
			int j;
			string StringComapreWith;
			int RowCount = DataGridHoseList.RowCount;
			int loopTo = RowCount - 1;
			for (i = 0; i <= loopTo; i++)
			{
				int loopTo1 = RowCount - 1;
				for (j = i + 1; j <= loopTo1; j++)
				{
					try
					{
						StringToComapre = DataGridHoseList.Rows[i].Cells[0].Value.ToString();
					}
					catch (Exception ex)
					{
						StringToComapre = string.Empty;
					}
					try
					{
						StringComapreWith = DataGridHoseList.Rows[j].Cells[0].Value.ToString();
					}
					catch (Exception ex)
					{
						StringComapreWith = string.Empty;
					}
					if (!IsItemIDGreaterInPosition(StringToComapre, StringComapreWith))
					{
						string TempString = string.Empty;
						int loopTo2 = DataGridHoseList.Columns.Count - 1;
						for (int k = 0; k <= loopTo2; k++)
						{
							if (DataGridHoseList.Rows[i].Cells[k].Value != null)
							{
								TempString = DataGridHoseList.Rows[i].Cells[k].Value.ToString();
							}
							else
							{
								TempString = string.Empty;
							}
							DataGridHoseList.Rows[i].Cells[k].Value = DataGridHoseList.Rows[j].Cells[k].Value;
							DataGridHoseList.Rows[j].Cells[k].Value = TempString;
						}
					}
				}
			}
		}
		/// <summary>
		/// Scales a 96-DPI size to the control's horizontal DPI: 30 at 120 DPI gives 37.5. A null
		/// control returns the value unchanged; any exception returns 0.
		/// </summary>
		public static double ChangeDimValueAccordingToDPI(double Value, Control oControl)
		{
			try
			{
				if (oControl is object)
				{
					var oGraphics = oControl.CreateGraphics();
					double MagnificationFactor = oGraphics.DpiX / 96f;
					double ReturnValue = Value * MagnificationFactor;
					oGraphics.Dispose();
					return ReturnValue;
				}
				else
				{
					return Value;
				}
			}
			catch (Exception ex)
			{
			}
			return default;
		}
		/// <summary>
		/// Returns to the first step: hides PanelBottom, restores the fixed-size top layout and
		/// re-enables Next and Cancel. The grid and HoseListTable are kept until the next Next
		/// rebuilds both.
		/// </summary>
		private void ButtBack_Click(object sender, EventArgs e)
		{
			PanelBottom.Visible = false;
			PanelBottom.Dock = System.Windows.Forms.DockStyle.None;
			PanelTop.Visible = true;
			this.MinimumSize = new System.Drawing.Size((int) Math.Round(PanelTop.Width + ChangeDimValueAccordingToDPI(5.0d, this)), (int) Math.Round(PanelTop.Height + ChangeDimValueAccordingToDPI(30d, this)));
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.Width = (int) Math.Round(PanelTop.Width + ChangeDimValueAccordingToDPI(15d, this));
			this.Height = (int) Math.Round(PanelTop.Height + ChangeDimValueAccordingToDPI(30d, this));
			PanelTop.Dock = System.Windows.Forms.DockStyle.Top;
			ButtNext.Enabled = true;
			ButtTopCancel.Enabled = true;
			AcceptButton = ButtNext;
			CancelButton = ButtTopCancel;
			lblStatus.Visible = false;
		}
		/// <summary>
		/// Disposing raises FHoseList_Disposed, which frees the single-instance slot;
		/// buttCancelCreate is wired to this handler too.
		/// </summary>
		private void ButtCancel_Click(object sender, EventArgs e)
		{
			Dispose();
		}
		/// <summary>
		/// Hides the form so the user can pick points in the drawing, then draws tables until every
		/// grid row is placed or a prompt is cancelled. noOfRowsCreated is the cursor shared with
		/// DrawHoseList: 0 here, advanced by each call. For 30 rows where each rectangle holds 12,
		/// three tables with 12, 12 and 6 rows are drawn.
		/// </summary>
		private void ButtInsert_Click(object sender, EventArgs e)
		{
			PanelBottom.Visible = false;
			Hide();
			noOfRowsCreated = 0;
			bool UserCancelled = false;
			while (noOfRowsCreated < DataGridHoseList.RowCount & !UserCancelled)
			{
				DrawHoseList(ref UserCancelled);
			}
			this.Close();
		}
		/// <summary>
		/// Returns null while a form already exists, so callers must check the result; the slot
		/// frees up when that form is disposed.
		/// </summary>
		public static FHoseList GetInstance(ObjectIdCollection SymbolsId)
		{
			if (myInstance == null)
			{
				myInstance = new FHoseList(SymbolsId);
				return myInstance;
			}
			else
			{
				return null;
			}
		}
		/// <summary>
		/// Removes the selected row from the grid only, after a Yes/No confirmation; HoseListTable
		/// is untouched, but the grid is what gets drawn and exported. An emptied grid disables
		/// Insert, Delete and Export.
		/// </summary>
		private void ButtDelete_Click(object sender, EventArgs e)
		{
			if (DataGridHoseList.SelectedRows.Count == 0)
			{
				return;
			}
			if (Interaction.MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedItem"), MsgBoxStyle.YesNo | MsgBoxStyle.Exclamation, Text) == MsgBoxResult.Yes)
			{
				DataGridHoseList.Rows.RemoveAt(DataGridHoseList.SelectedRows[0].Index);
			}
			if (DataGridHoseList.RowCount == 0)
			{
				ButtInsert.Enabled = false;
				ButtDelete.Enabled = false;
				ButtExporttoExcel.Enabled = false;
			}
		}
		/// <summary>
		/// Moves the selected row up by swapping every cell value with the row above, then moves
		/// the selection with it. With no selection the current row is selected first.
		/// SelectionChanged disables this button whenever row 0 is selected.
		/// </summary>
		private void ButtUp_Click(object sender, EventArgs e)
		{
			int RowIndex;
			int i;
			if (DataGridHoseList.SelectedRows.Count == 0)
			{
				DataGridHoseList.CurrentRow.Selected = true;
			}
			RowIndex = DataGridHoseList.SelectedRows[0].Index;
			int loopTo = DataGridHoseList.Columns.Count - 1;
			for (i = 0; i <= loopTo; i++)
			{
				string CellValue = Conversions.ToString(DataGridHoseList.Rows[RowIndex].Cells[i].Value);
				DataGridHoseList.Rows[RowIndex].Cells[i].Value = DataGridHoseList.Rows[RowIndex - 1].Cells[i].Value;
				DataGridHoseList.Rows[RowIndex - 1].Cells[i].Value = CellValue;
			}
			DataGridHoseList.Rows[RowIndex].Selected = false;
			DataGridHoseList.Rows[RowIndex - 1].Selected = true;
		}
		/// <summary>
		/// Mirror of ButtUp_Click with an explicit guard: on the last row it returns without
		/// changes.
		/// </summary>
		private void ButtDown_Click(object sender, EventArgs e)
		{
			int RowIndex;
			int i;
			if (DataGridHoseList.SelectedRows.Count == 0)
			{
				DataGridHoseList.CurrentRow.Selected = true;
			}
			RowIndex = DataGridHoseList.SelectedRows[0].Index;
			if (RowIndex >= DataGridHoseList.Rows.Count - 1)
			{
				return;
			}
			int loopTo = DataGridHoseList.Columns.Count - 1;
			for (i = 0; i <= loopTo; i++)
			{
				string CellValue = Conversions.ToString(DataGridHoseList.Rows[RowIndex].Cells[i].Value);
				DataGridHoseList.Rows[RowIndex].Cells[i].Value = DataGridHoseList.Rows[RowIndex + 1].Cells[i].Value;
				DataGridHoseList.Rows[RowIndex + 1].Cells[i].Value = CellValue;
			}
			DataGridHoseList.Rows[RowIndex].Selected = false;
			DataGridHoseList.Rows[RowIndex + 1].Selected = true;
		}
		/// <summary>
		/// Closes the form from the first step; ButtTopCancel also carries DialogResult Cancel and
		/// is the form's CancelButton there.
		/// </summary>
		private void buttCancelTop_Click(object sender, EventArgs e)
		{
			Close();
		}
		/// <summary>
		/// Keeps the row buttons in step with the selection: Up only below the first row, Down only
		/// above the last, Delete for any selected row. An empty selection leaves the buttons as
		/// they are.
		/// </summary>
		private void DataGridHoseList_SelectionChanged(object sender, EventArgs e)
		{
			if (DataGridHoseList.SelectedRows.Count == 0)
			{
				return;
			}
			if (DataGridHoseList.SelectedRows[0].Index > 0)
			{
				ButtUp.Enabled = true;
			}
			else
			{
				ButtUp.Enabled = false;
			}
			if (DataGridHoseList.SelectedRows[0].Index < DataGridHoseList.RowCount - 1)
			{
				ButtDown.Enabled = true;
			}
			else
			{
				ButtDown.Enabled = false;
			}
			ButtDelete.Enabled = true;
		}
		/// <summary>
		/// Highlights the button-style radio while it is checked and restores the normal
		/// visual-style colour when it is not.
		/// </summary>
		private void RadSelect_CheckedChanged(object sender, EventArgs e)
		{
			if (RadSelect.Checked)
			{
				RadSelect.BackColor = ColorTranslator.FromOle(6936057);
			}
			else
			{
				RadSelect.BackColor = System.Drawing.SystemColors.Control;
				RadSelect.UseVisualStyleBackColor = true;
			}
		}
		/// <summary>
		/// Same highlighting for the active drawing option.
		/// </summary>
		private void RadActivePage_CheckedChanged(object sender, EventArgs e)
		{
			if (RadActivePage.Checked)
			{
				RadActivePage.BackColor = ColorTranslator.FromOle(6936057);
			}
			else
			{
				RadActivePage.BackColor = System.Drawing.SystemColors.Control;
				RadActivePage.UseVisualStyleBackColor = true;
			}
		}
		/// <summary>
		/// Points the data, title and header cell styles of the table style at the drawing's
		/// "Standard" text style.
		/// </summary>
		private void SetTableTextStyle(Document acDoc, Autodesk.AutoCAD.DatabaseServices.Transaction acTrans, Autodesk.AutoCAD.DatabaseServices.TableStyle acTableStyle)
		{
			Autodesk.AutoCAD.DatabaseServices.ObjectId TextStyleID;

			Autodesk.AutoCAD.DatabaseServices.TextStyleTable acTextStyleTable = (Autodesk.AutoCAD.DatabaseServices.TextStyleTable) acTrans.GetObject(acDoc.Database.TextStyleTableId, OpenMode.ForRead);
			TextStyleID = acTextStyleTable["Standard"];
			acTableStyle.SetTextStyle(TextStyleID, "_DATA");
			acTableStyle.SetTextStyle(TextStyleID, "_TITLE");
			acTableStyle.SetTextStyle(TextStyleID, "_HEADER");
		}

		/// <summary>
		/// Draws one table of grid rows into model space, starting at grid row noOfRowsCreated. The
		/// user picks two corners; their vertical distance is the height budget, and rows are added
		/// until the laid-out table reaches it, always at least one. Grid columns 0 to ColumnCount
		/// - 3 are written, with widths from oArrayofWidth, alignments from AlignmentHashTable and
		/// the heading placed as the format says. Cancelling a prompt sets UserCancelled; any other
		/// failure aborts the transaction so nothing is added.
		/// </summary>
		private void DrawHoseList(ref bool UserCancelled)
		{
			Database AcCurDb;
			Document oDwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
			Autodesk.AutoCAD.DatabaseServices.Transaction oTrans;
			Autodesk.AutoCAD.ApplicationServices.DocumentLock oLock;
			Autodesk.AutoCAD.EditorInput.Editor oEditor = oDwg.Editor;

			PromptCornerOptions pCornerOpts;
			PromptPointOptions pPtOpts;
			PromptPointResult pPtRes;
			Settings oAppSettings = new Settings();
			oAppSettings = CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument);
			// Text size now comes from the chosen format rather than the general list setting read
			// at load.
			if (oAppSettings.DrawingUnit == Settings.EnumUnitType.kImperial)
			{
				textHeight = CurrentFormat.TextSizeInch;
				DrawingUnit = Settings.EnumDrawingLengthUnit.kInch;
			}
			else
			{
				textHeight = CurrentFormat.TextSizeMM;
				DrawingUnit = Settings.EnumDrawingLengthUnit.kMm;
			}
			oDwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
			oEditor = oDwg.Editor;
			pPtOpts = new Autodesk.AutoCAD.EditorInput.PromptPointOptions("\n" + resManager.GetString("SelectAreaToCreateHoseListSpecifyFirstCorner"));
			pPtRes = oEditor.GetPoint(pPtOpts);
			// Cancel or any non-OK answer ends the insert loop in ButtInsert_Click.
			if (pPtRes.Status != Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
			{
				UserCancelled = true;
				MiscMethods.acedPostCommandPrompt();
				return;
			}
			Point3d StartPoint = pPtRes.Value;
			pCornerOpts = new PromptCornerOptions("\n" + resManager.GetString("SpecifyOppositeCorner"), StartPoint);
			pPtRes = oEditor.GetCorner(pCornerOpts);
			if (pPtRes.Status != Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
			{
				UserCancelled = true;
				MiscMethods.acedPostCommandPrompt();
				return;
			}
			MiscMethods.acedPostCommandPrompt();
			// E.g. corners at Y 200 and Y 120 give a height budget of 80 drawing units.
			double HalfPageHeight = StartPoint.Y;
			double PageHeight = Math.Abs(HalfPageHeight - pPtRes.Value.Y);
			// The table grows downward from its Position, so the higher corner becomes the
			// insertion point; when that is the second pick its X is used as well.
			if (StartPoint.Y < pPtRes.Value.Y)
			{
				StartPoint = pPtRes.Value;
			}
			AcCurDb = oDwg.Database;
			oTrans = AcCurDb.TransactionManager.StartTransaction();
			// The document is locked for writing before the table style and table are changed; the
			// lock is released in finally.
			oLock = oDwg.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, null, null, false);
			try
			{
				BlockTable acBlkTbl;
				DBDictionary acLayoutDict;
				BlockTableRecord acBlkTblRec;
				ObjectId TableStyleId;
				Autodesk.AutoCAD.DatabaseServices.Table acTable;
				Autodesk.AutoCAD.DatabaseServices.TableStyle acTableStyle;
				acBlkTbl = (BlockTable) oTrans.GetObject(AcCurDb.BlockTableId, OpenMode.ForWrite);
				acLayoutDict = (DBDictionary) oTrans.GetObject(oDwg.Database.TableStyleDictionaryId, OpenMode.ForRead);
				// GetAt throws when the named style is missing, and the catch then creates it with
				// full settings; an existing style only gets its text heights and margins
				// refreshed.
				try
				{
					TableStyleId = acLayoutDict.GetAt("HyDraw Hose List");
					acTableStyle = (Autodesk.AutoCAD.DatabaseServices.TableStyle) oTrans.GetObject(TableStyleId, OpenMode.ForWrite);
					UpdateTableStyleProperties(ref acTableStyle);
					SetTableTextStyle(oDwg, oTrans, acTableStyle);
				}
				catch (Exception ex)
				{
					acLayoutDict.UpgradeOpen();
					var acTableStyle2 = new Autodesk.AutoCAD.DatabaseServices.TableStyle();
					TableStyleId = acLayoutDict.SetAt("HyDraw Hose List", acTableStyle2);
					SetTableStyleProperties(acTableStyle2);
					SetTableTextStyle(oDwg, oTrans, acTableStyle2);
					oTrans.AddNewlyCreatedDBObject(acTableStyle2, true);
				}
				acBlkTblRec = (BlockTableRecord) oTrans.GetObject(acBlkTbl[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
				acTable = new Autodesk.AutoCAD.DatabaseServices.Table();
				acTable.TableStyle = TableStyleId;
				acTable.Position = StartPoint;
				// Marks the first row as a header row before any content is added.
				acTable.Cells[0, -1].Style = "_HEADER";
				int rtPosition;
				int colIndex;
				int rowIndex;
				int colIndex1;
				int rowIndex1;
				// Heading "Above": row 0 gets the headers and data rows are inserted from row 1
				// on.
				if (Operators.CompareString(CurrentFormat.Heading, "Above", false) == 0)
				{
					int loopTo = DataGridHoseList.ColumnCount - 3;
					for (colIndex = 0; colIndex <= loopTo; colIndex++)
					{
						if (colIndex == 0)
						{
							acTable.Columns[colIndex].Width = oArrayofWidth[colIndex];
							acTable.Cells[0, colIndex].TextString = DataGridHoseList.Columns[colIndex].HeaderText;
						}
						else
						{
							// Column 0 already exists and is resized; the rest are inserted with
							// their widths.
							acTable.InsertColumns(colIndex, oArrayofWidth[colIndex], 1);
							acTable.Cells[0, colIndex].TextString = DataGridHoseList.Columns[colIndex].HeaderText;
						}
					}
					CellRange.Create((Autodesk.AutoCAD.DatabaseServices.Table) acTable, 0, 0, acTable.Rows.Count - 1, acTable.Columns.Count - 1);
					rowIndex = 1;
					var loopTo1 = (short) DataGridHoseList.RowCount - 1;
					for (rowIndex1 = noOfRowsCreated; rowIndex1 <= loopTo1; rowIndex1++)
					{
						// Layout is regenerated before each row so Height reflects the rows placed
						// so far; the check only stops from the second row on, so the last row
						// added can take the table past the budget.
						acTable.GenerateLayout();
						if (PageHeight <= acTable.Height & rowIndex1 > noOfRowsCreated)
						{
							break;
						}
						// Inserts one row with a height of 0.25 at rowIndex, below the rows
						// already filled.
						acTable.InsertRows(rowIndex, 0.25, 1);
						var loopTo2 = DataGridHoseList.ColumnCount - 3;
						for (colIndex1 = 0; colIndex1 <= loopTo2; colIndex1++)
						{
							if (DataGridHoseList.Rows[rowIndex1].Cells[colIndex1].Value != null)
							{
								acTable.Cells[rowIndex, colIndex1].TextString = DataGridHoseList.Rows[rowIndex1].Cells[colIndex1].Value.ToString();
							}
						}
						rowIndex++;
					}
				}
				else if (Operators.CompareString(CurrentFormat.Heading, "Below", false) == 0)
				{
					int loopTo3 = DataGridHoseList.ColumnCount - 3;
					for (colIndex1 = 0; colIndex1 <= loopTo3; colIndex1++)
					{
						if (colIndex1 == 0)
						{
							acTable.Columns[colIndex1].Width = oArrayofWidth[colIndex1];
						}
						else
						{
							acTable.InsertColumns(colIndex1, oArrayofWidth[colIndex1], 1);
						}
					}
					CellRange.Create((Autodesk.AutoCAD.DatabaseServices.Table) acTable, 0, 0, acTable.Rows.Count - 1, acTable.Columns.Count - 1);
					rowIndex = 1;
					var loopTo4 = (short) DataGridHoseList.RowCount - 1;
					for (rowIndex1 = noOfRowsCreated; rowIndex1 <= loopTo4; rowIndex1++)
					{
						acTable.GenerateLayout();
						if (PageHeight <= acTable.Height & rowIndex1 > noOfRowsCreated)
						{
							break;
						}
						acTable.InsertRows(rowIndex, 0.25, 1);
						var loopTo5 = DataGridHoseList.ColumnCount - 3;
						for (colIndex = 0; colIndex <= loopTo5; colIndex++)
						{
							if (DataGridHoseList.Rows[rowIndex1].Cells[colIndex].Value != null)
							{
								acTable.Cells[rowIndex - 1, colIndex].TextString = DataGridHoseList.Rows[rowIndex1].Cells[colIndex].Value.ToString();
							}
						}
						rowIndex++;
					}
					var loopTo6 = DataGridHoseList.ColumnCount - 3;
					for (colIndex = 0; colIndex <= loopTo6; colIndex++)
					{
						acTable.Cells[acTable.Rows.Count - 1, colIndex].TextString = DataGridHoseList.Columns[colIndex].HeaderText;
					}
				}
				else
				{
					int loopTo7 = DataGridHoseList.ColumnCount - 3;
					for (colIndex = 0; colIndex <= loopTo7; colIndex++)
					{
						if (colIndex == 0)
						{
							acTable.Columns[colIndex].Width = oArrayofWidth[colIndex];
						}
						else
						{
							acTable.InsertColumns(colIndex, oArrayofWidth[colIndex], 1);
						}
					}
					CellRange.Create((Autodesk.AutoCAD.DatabaseServices.Table) acTable, 0, 0, acTable.Rows.Count - 1, acTable.Columns.Count - 1);
					rowIndex = 0;
					var loopTo8 = (short) DataGridHoseList.RowCount - 1;
					for (rowIndex1 = noOfRowsCreated; rowIndex1 <= loopTo8; rowIndex1++)
					{
						acTable.GenerateLayout();
						if (PageHeight <= acTable.Height & rowIndex1 > noOfRowsCreated)
						{
							break;
						}
						if (rowIndex > 0)
						{
							acTable.InsertRows(rowIndex, 0.25, 1);
						}
						var loopTo9 = DataGridHoseList.ColumnCount - 3;
						for (colIndex = 0; colIndex <= loopTo9; colIndex++)
						{
							if (DataGridHoseList.Rows[rowIndex1].Cells[colIndex].Value != null)
							{
								acTable.Cells[rowIndex, colIndex].TextString = DataGridHoseList.Rows[rowIndex1].Cells[colIndex].Value.ToString();
							}
						}
						rowIndex++;
					}
				}
				int loopTo10 = DataGridHoseList.ColumnCount - 3;
				// Column alignment comes from the format: 0 left, 1 centre, 2 right, and anything
				// else or a missing key left.
				for (colIndex = 0; colIndex <= loopTo10; colIndex++)
				{
					rtPosition = 0;
					if (AlignmentHashTable.Contains("Key" + DataGridHoseList.Columns[colIndex].Name.ToUpper(resManager.GetEnCurrentCulture())))
					{
						rtPosition = Conversions.ToInteger(AlignmentHashTable["Key" + DataGridHoseList.Columns[colIndex].Name.ToUpper(resManager.GetEnCurrentCulture())]);
					}
					switch (rtPosition)
					{
						case 0:
							{
								acTable.Columns[colIndex].Alignment = CellAlignment.MiddleLeft;
								break;
							}
						case 1:
							{
								acTable.Columns[colIndex].Alignment = CellAlignment.MiddleCenter;
								break;
							}
						case 2:
							{
								acTable.Columns[colIndex].Alignment = CellAlignment.MiddleRight;
								break;
							}
						default:
							{
								acTable.Columns[colIndex].Alignment = CellAlignment.MiddleLeft;
								break;
							}
					}
				}
				// With a heading the table has one extra row, so 1 header plus 4 data rows
				// (Rows.Count 5) advance the cursor by 4; without one every row is data.
				if (Operators.CompareString(CurrentFormat.Heading, "Above", false) == 0 | Operators.CompareString(CurrentFormat.Heading, "Below", false) == 0)
				{
					noOfRowsCreated = (short) ((int) noOfRowsCreated + acTable.Rows.Count - 1);
				}
				else
				{
					noOfRowsCreated = (short) ((int) noOfRowsCreated + acTable.Rows.Count);
				}
				SetAllignmentForCell(ref acTable, CurrentFormat.Heading);
				// Applies the text height to every cell after the row styles are set, then lays
				// out again before the table is added.
				CellRange.Create((Autodesk.AutoCAD.DatabaseServices.Table) acTable, 0, 0, acTable.Rows.Count - 1, acTable.Columns.Count - 1).TextHeight = textHeight;
				acTable.GenerateLayout();
				acBlkTblRec.AppendEntity(acTable);
				oTrans.AddNewlyCreatedDBObject(acTable, true);
				oTrans.Commit();
			}
			catch (Exception ex)
			{
				oTrans.Abort();
			}
			finally
			{
				oLock.Dispose();
				oTrans.Dispose();
			}
		}
		/// <summary>
		/// Sets row styles and data cell alignment for a heading above or below the data, with the
		/// same alignment codes as the table columns. Other heading values change nothing, and
		/// errors are shown in a message box rather than aborting the drawing.
		/// </summary>
		private void SetAllignmentForCell(ref Autodesk.AutoCAD.DatabaseServices.Table HoselistTable, string HeadingStyle)
		{
			int RtPosition;
			int colIndex;
			try
			{
				if (Operators.CompareString(HeadingStyle, "Above", false) == 0)
				{
					HoselistTable.Rows[0].Style = "_HEADER";
					HoselistTable.Rows[1].Style = "_DATA";
					int loopTo = DataGridHoseList.ColumnCount - 3;
					for (colIndex = 0; colIndex <= loopTo; colIndex++)
					{
						RtPosition = 0;
						if (AlignmentHashTable.Contains("Key" + DataGridHoseList.Columns[colIndex].Name.ToUpper(resManager.GetEnCurrentCulture())))
						{
							RtPosition = Conversions.ToInteger(AlignmentHashTable["Key" + DataGridHoseList.Columns[colIndex].Name.ToUpper(resManager.GetEnCurrentCulture())]);
						}
						switch (RtPosition)
						{
							case 0:
								{
									HoselistTable.Cells[1, colIndex].Alignment = CellAlignment.MiddleLeft;
									break;
								}
							case 1:
								{
									HoselistTable.Cells[1, colIndex].Alignment = CellAlignment.MiddleCenter;
									break;
								}
							case 2:
								{
									HoselistTable.Cells[1, colIndex].Alignment = CellAlignment.MiddleRight;
									break;
								}
							default:
								{
									HoselistTable.Cells[1, colIndex].Alignment = CellAlignment.MiddleLeft;
									break;
								}
						}
					}
				}
				else if (Operators.CompareString(HeadingStyle, "Below", false) == 0)
				{
					// The last row is the header, and the first and last data rows get the data
					// style and per-column alignment.
					HoselistTable.Rows[HoselistTable.Rows.Count - 1].Style = "_HEADER";
					HoselistTable.Rows[HoselistTable.Rows.Count - 2].Style = "_DATA";
					HoselistTable.Rows[0].Style = "_DATA";
					int loopTo1 = DataGridHoseList.ColumnCount - 3;
					for (colIndex = 0; colIndex <= loopTo1; colIndex++)
					{
						RtPosition = 0;
						if (AlignmentHashTable.Contains("Key" + DataGridHoseList.Columns[colIndex].Name.ToUpper(resManager.GetEnCurrentCulture())))
						{
							RtPosition = Conversions.ToInteger(AlignmentHashTable["Key" + DataGridHoseList.Columns[colIndex].Name.ToUpper(resManager.GetEnCurrentCulture())]);
						}
						switch (RtPosition)
						{
							case 0:
								{
									HoselistTable.Cells[0, colIndex].Alignment = CellAlignment.MiddleLeft;
									HoselistTable.Cells[HoselistTable.Rows.Count - 2, colIndex].Alignment = CellAlignment.MiddleLeft;
									break;
								}
							case 1:
								{
									HoselistTable.Cells[0, colIndex].Alignment = CellAlignment.MiddleCenter;
									HoselistTable.Cells[HoselistTable.Rows.Count - 2, colIndex].Alignment = CellAlignment.MiddleCenter;
									break;
								}
							case 2:
								{
									HoselistTable.Cells[0, colIndex].Alignment = CellAlignment.MiddleRight;
									HoselistTable.Cells[HoselistTable.Rows.Count - 2, colIndex].Alignment = CellAlignment.MiddleRight;
									break;
								}
							default:
								{
									HoselistTable.Cells[0, colIndex].Alignment = CellAlignment.MiddleLeft;
									HoselistTable.Cells[HoselistTable.Rows.Count - 2, colIndex].Alignment = CellAlignment.MiddleLeft;
									break;
								}
						}
					}
				}
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.Message);
			}
		}
		/// <summary>
		/// Refreshes an existing table style: text height for data, title and header rows, and
		/// equal cell margins of 1 drawing unit, or 0.04 in inch drawings, on all four sides of the
		/// three cell styles.
		/// </summary>
		private void UpdateTableStyleProperties(ref Autodesk.AutoCAD.DatabaseServices.TableStyle acTableStyle)
		{
			acTableStyle.SetTextHeight(textHeight, (int) RowType.DataRow);
			acTableStyle.SetTextHeight(textHeight, (int) RowType.TitleRow);
			acTableStyle.SetTextHeight(textHeight, (int) RowType.HeaderRow);
			double DefaultMargin = 1d;
			if (DrawingUnit == Settings.EnumDrawingLengthUnit.kInch)
			{
				DefaultMargin = 0.04d;
			}
			acTableStyle.SetMargin(CellMargins.Top, DefaultMargin, "_DATA");
			acTableStyle.SetMargin(CellMargins.Bottom, DefaultMargin, "_DATA");
			acTableStyle.SetMargin(CellMargins.Left, DefaultMargin, "_DATA");
			acTableStyle.SetMargin(CellMargins.Right, DefaultMargin, "_DATA");
			acTableStyle.SetMargin(CellMargins.Top, DefaultMargin, "_TITLE");
			acTableStyle.SetMargin(CellMargins.Bottom, DefaultMargin, "_TITLE");
			acTableStyle.SetMargin(CellMargins.Left, DefaultMargin, "_TITLE");
			acTableStyle.SetMargin(CellMargins.Right, DefaultMargin, "_TITLE");
			acTableStyle.SetMargin(CellMargins.Top, DefaultMargin, "_HEADER");
			acTableStyle.SetMargin(CellMargins.Bottom, DefaultMargin, "_HEADER");
			acTableStyle.SetMargin(CellMargins.Left, DefaultMargin, "_HEADER");
			acTableStyle.SetMargin(CellMargins.Right, DefaultMargin, "_HEADER");
		}
		/// <summary>
		/// Sets up a newly created table style: the same heights and margins as
		/// UpdateTableStyleProperties, plus a localized description and a suppressed title row.
		/// </summary>
		private void SetTableStyleProperties(Autodesk.AutoCAD.DatabaseServices.TableStyle acTableStyle)
		{
			acTableStyle.Description = resManager.GetString("StyleForHydrawHoseList");
			acTableStyle.IsTitleSuppressed = true;
			acTableStyle.SetTextHeight(textHeight, (int) RowType.DataRow);
			acTableStyle.SetTextHeight(textHeight, (int) RowType.TitleRow);
			acTableStyle.SetTextHeight(textHeight, (int) RowType.HeaderRow);
			double DefaultMargin = 1.0d;
			if (DrawingUnit == Settings.EnumDrawingLengthUnit.kInch)
			{
				DefaultMargin = 0.04d;
			}
			acTableStyle.SetMargin(CellMargins.Top, DefaultMargin, "_DATA");
			acTableStyle.SetMargin(CellMargins.Bottom, DefaultMargin, "_DATA");
			acTableStyle.SetMargin(CellMargins.Left, DefaultMargin, "_DATA");
			acTableStyle.SetMargin(CellMargins.Right, DefaultMargin, "_DATA");
			acTableStyle.SetMargin(CellMargins.Top, DefaultMargin, "_TITLE");
			acTableStyle.SetMargin(CellMargins.Bottom, DefaultMargin, "_TITLE");
			acTableStyle.SetMargin(CellMargins.Left, DefaultMargin, "_TITLE");
			acTableStyle.SetMargin(CellMargins.Right, DefaultMargin, "_TITLE");
			acTableStyle.SetMargin(CellMargins.Top, DefaultMargin, "_HEADER");
			acTableStyle.SetMargin(CellMargins.Bottom, DefaultMargin, "_HEADER");
			acTableStyle.SetMargin(CellMargins.Left, DefaultMargin, "_HEADER");
			acTableStyle.SetMargin(CellMargins.Right, DefaultMargin, "_HEADER");
		}
		/// <summary>
		/// Any failure not handled inside ExporttoExcelFile ends in one generic message.
		/// </summary>
		private void ButtExporttoExcel_Click(object sender, EventArgs e)
		{
			try
			{
				ExporttoExcelFile();
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(resManager.GetString("ErrorOccurredWhileExportingHoseListToExcel"), MsgBoxStyle.OkOnly, Text);
			}
		}
		/// <summary>
		/// Writes the visible grid columns into the first sheet of a new hidden Excel instance,
		/// lets the user choose a file name and type, saves, and quits Excel. The header row goes
		/// above or below the data per the format's Heading, or is left out for "NoHeader". Cells
		/// are 1-based: with the heading above and three rows, headers fill row 1 and data rows 2
		/// to 4; with it below, data fills rows 1 to 3 and headers row 4.
		/// </summary>
		public void ExporttoExcelFile()
		{
			bool WriteHeader;
			int WritingHeaderLocation = 0;
			object oExcel;
			long FileFormat;
			var oExcelGuid = new Guid("00024500-0000-0000-C000-000000000046");
			try
			{
				// Create a new instance of Excel
				oExcel = new Microsoft.Office.Interop.Excel.Application();
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly, Text);
				return;
			}
			// Excel stays hidden and its alerts are suppressed, so the save below isn't held up by
			// a prompt.
			NewLateBinding.LateSet(oExcel, null, "Visible", new object[] {
				false
			}, null, null);
			try
			{
				NewLateBinding.LateSet(oExcel, null, "DisplayAlerts", new object[] {
					false
				}, null, null);
			}
			catch (Exception ex)
			{
			}
			// Makes sure there is a workbook with at least one sheet before sheet 1 is fetched.
			if (NewLateBinding.LateGet(oExcel, null, "ActiveWorkbook", new object[] { }, null, null, null) == null)
			{
				NewLateBinding.LateCall(NewLateBinding.LateGet(oExcel, null, "Workbooks", new object[] { }, null, null, null), null, "Add", new object[] { }, null, null, null, true);
			}
			if (Operators.ConditionalCompareObjectEqual(NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(oExcel, null, "ActiveWorkbook", new object[] { }, null, null, null), null, "Sheets", new object[] { }, null, null, null), null, "Count", new object[] { }, null, null, null), 0, false))
			{
				NewLateBinding.LateCall(NewLateBinding.LateGet(NewLateBinding.LateGet(oExcel, null, "ActiveWorkbook", new object[] { }, null, null, null), null, "Sheets", new object[] { }, null, null, null), null, "Add", new object[] { }, null, null, null, true);
			}
			Microsoft.Office.Interop.Excel.Worksheet Worksheet = (Microsoft.Office.Interop.Excel.Worksheet) NewLateBinding.LateGet(NewLateBinding.LateGet(oExcel, null, "ActiveWorkbook", new object[] { }, null, null, null), null, "Sheets", new object[] {
				1
			}, null, null, null);
			Worksheet.Range["A1:Z1000"].Clear();
			Microsoft.Office.Interop.Excel.Range cell = Worksheet.Cells;
			int rowoffset = 1;
			int i;
			int RowIndex = rowoffset;
			WriteHeader = true;
			if (Operators.CompareString(CurrentFormat.Heading, "Above", false) == 0)
			{
				WritingHeaderLocation = rowoffset;
				RowIndex = rowoffset + 1;
			}
			else if (Operators.CompareString(CurrentFormat.Heading, "Below", false) == 0)
			{
				WritingHeaderLocation = rowoffset + DataGridHoseList.Rows.Count;
				RowIndex = rowoffset;
			}
			else if (Operators.CompareString(CurrentFormat.Heading, "NoHeader", false) == 0)
			{
				WriteHeader = false;
			}
			// Stops at Count - 3 so the hidden Name and AssemblyID columns are not exported.
			int loopTo = DataGridHoseList.Columns.Count - 3;
			for (i = 0; i <= loopTo; i++)
			{
				if (WriteHeader)
				{
					cell[WritingHeaderLocation, (1 + i)] = DataGridHoseList.Columns[i].HeaderText;
					NewLateBinding.LateSetComplex(NewLateBinding.LateGet(cell[WritingHeaderLocation, (1 + i)], null, "Font", new object[] { }, null, null, null), null, "FontStyle", new object[] {
						"Bold"
					}, null, null, false, true);
					NewLateBinding.LateSetComplex(NewLateBinding.LateGet(cell[WritingHeaderLocation, (1 + i)], null, "Font", new object[] { }, null, null, null), null, "Size", new object[] {
						10
					}, null, null, false, true);
				}
			}
			// Columns A to Z get the text format so values such as "007" or "1/2" are kept as
			// written rather than converted.
			Worksheet.Range["A:Z"].NumberFormat = "@";
			int loopTo1 = DataGridHoseList.Rows.Count - 1;
			for (int j = 0; j <= loopTo1; j++)
			{
				int loopTo2 = DataGridHoseList.Columns.Count - 3;
				for (i = 0; i <= loopTo2; i++)
				{
					if (DataGridHoseList.Rows[j].Cells[i].Value != null)
					{
						// Grid row j lands in sheet row RowIndex + j and grid column i in sheet
						// column 1 + i; null cells stay blank.
						cell[RowIndex + j, 1 + i] = DataGridHoseList.Rows[j].Cells[i].Value.ToString();
					}
				}
			}
			// AutoFit covers rows 1 to the grid row count, e.g. A1:Z3 for three rows.
			Worksheet.Range["A1:Z" + Conversions.ToString(DataGridHoseList.Rows.Count)].Columns.AutoFit();
			SaveFileDialog1.DefaultExt = ".xls;.xlsx";
			SaveFileDialog1.FileName = resManager.GetString("HoseAssemblyList");
			SaveFileDialog1.Title = resManager.GetString("SaveHoseList");
			SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments);
			SaveFileDialog1.AddExtension = true;
			SaveFileDialog1.Filter = "Excel Workbook (.xlsx)|*.xlsx|Excel 97-2003 Workbook (.xls)|*.xls|Excel Macro Enabled Workbook (*.xlsm)|*.xlsm";
			try
			{
				if (SaveFileDialog1.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
				{
					// The chosen extension picks the save format; an unrecognized one is saved in
					// the 97-2003 format.
					string FileExtn = System.IO.Path.GetExtension(SaveFileDialog1.FileName).ToLowerInvariant();
					if (Operators.CompareString(FileExtn, ".xls", false) == 0)
					{
						FileFormat = Convert.ToInt64(Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8);
					}
					else if (Operators.CompareString(FileExtn, ".xlsx", false) == 0)
					{
						FileFormat = Convert.ToInt64(Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook);
					}
					else if (Operators.CompareString(FileExtn, ".xlsm", false) == 0)
					{
						FileFormat = Convert.ToInt64(Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbookMacroEnabled);
					}
					else
					{
						FileFormat = Convert.ToInt64(Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8);
					}
					Worksheet.SaveAs(SaveFileDialog1.FileName, FileFormat);
				}
			}
			catch (Exception ex)
			{
				// Save errors are reported with a hint that the file may be open elsewhere; Excel
				// is still shut down afterwards.
				Interaction.MsgBox(ex.Message + Environment.NewLine + resManager.GetString("ItMayBeOpenInAnotherApplication"), MsgBoxStyle.OkOnly, this.Text);
			}
			// Quits Excel, drops the references and forces a collection so the released COM
			// wrappers can be finalized.
			NewLateBinding.LateCall(oExcel, null, "Quit", new object[] { }, null, null, null, true);
			oExcel = null;
			Worksheet = null;
			cell = null;
			GC.Collect();
		}
		/// <summary>
		/// Moves the form to a position suited to the current screen once it is visible.
		/// </summary>
		private void FHoseList_Shown(object sender, EventArgs e)
		{
			CUtility.GetFormLocationAsPerScreen(this);
		}
		/// <summary>
		/// Forwards the grid's Sorted event to the comparison handler below.
		/// </summary>
		private void DataGridHoseList_SortedHandler(object sender, EventArgs e)
		{
			DataGridHoseList_Sorted(sender, (DataGridViewSortCompareEventArgs) e);
		}
		/// <summary>
		/// For column 0, orders two cell values by item ID in both directions: 1 when the first
		/// ranks after the second, -1 when the second ranks after the first, 0 otherwise.
		/// </summary>
		private void DataGridHoseList_Sorted(object sender, DataGridViewSortCompareEventArgs e)
		{
			if (e.Column.Index == 0)
			{
				if (IsItemIDGreaterInPosition(e.CellValue1.ToString(), e.CellValue2.ToString()))
				{
					e.SortResult = 1;
				}
				else if (IsItemIDGreaterInPosition(e.CellValue2.ToString(), e.CellValue1.ToString()))
				{
					e.SortResult = -1;
				}
				else
				{
					e.SortResult = 0;
				}
				e.Handled = true;
			}
		}
		/// <summary>
		/// Ranks StringToComapre against StringComapreWith after splitting each with
		/// SplitToTextAndNumberPart. Numeric leading parts compare by value, then by the rest
		/// ignoring case; text leading parts compare ignoring case, then by trailing number; mixed
		/// kinds compare the whole strings ignoring case. "10A" ranks after "9B" since 10 &gt; 9,
		/// and "A10" after "A9" since both split to "A" and 10 &gt; 9.
		/// </summary>
		public bool IsGreaterInPosition(string StringToComapre, string StringComapreWith)
		{
			bool IsGreaterInPosition = false;
			string FirstPartOfArgument1;
			string SecondPartOfArgument1;
			string FirstPartOfArgument2 = string.Empty;
			string SecondPartOfArgument2 = string.Empty;
			FirstPartOfArgument1 = string.Empty;
			SecondPartOfArgument1 = string.Empty;
			// The first argument's parts go into the ...Argument2 variables and the second's into
			// the ...Argument1 ones.
			SplitToTextAndNumberPart(StringToComapre, ref FirstPartOfArgument2, ref SecondPartOfArgument2);
			SplitToTextAndNumberPart(StringComapreWith, ref FirstPartOfArgument1, ref SecondPartOfArgument1);
			if ((IsNumeric(FirstPartOfArgument2)) & (IsNumeric(FirstPartOfArgument1)))
			{
				if (Conversion.Val(FirstPartOfArgument2) > Conversion.Val(FirstPartOfArgument1))
				{
					IsGreaterInPosition = true;
				}
				else if (Conversion.Val(FirstPartOfArgument2) < Conversion.Val(FirstPartOfArgument1))
				{
					IsGreaterInPosition = false;
				}
				else if (Conversion.Val(FirstPartOfArgument2) == Conversion.Val(FirstPartOfArgument1))
				{
					if (Operators.CompareString(Strings.UCase(SecondPartOfArgument2), Strings.UCase(SecondPartOfArgument1), false) > 0)
					{
						IsGreaterInPosition = true;
					}
					else
					{
						IsGreaterInPosition = false;
					}
				}
			}
			else if ((!IsNumeric(FirstPartOfArgument2)) & (!IsNumeric(FirstPartOfArgument1)))
			{
				if (Operators.CompareString(Strings.UCase(FirstPartOfArgument2), Strings.UCase(FirstPartOfArgument1), false) > 0)
				{
					IsGreaterInPosition = true;
				}
				else if (Operators.CompareString(Strings.UCase(FirstPartOfArgument2), Strings.UCase(FirstPartOfArgument1), false) < 0)
				{
					IsGreaterInPosition = false;
				}
				else if (Operators.CompareString(Strings.UCase(FirstPartOfArgument2), Strings.UCase(FirstPartOfArgument1), false) == 0)
				{
					if ((IsNumeric(SecondPartOfArgument2)) & (IsNumeric(SecondPartOfArgument1)))
					{
						if (Math.Abs(Conversion.Val(SecondPartOfArgument2)) > Math.Abs(Conversion.Val(SecondPartOfArgument1)))
						{
							IsGreaterInPosition = true;
						}
						else if (Math.Abs(Conversion.Val(SecondPartOfArgument2)) < Math.Abs(Conversion.Val(SecondPartOfArgument1)))
						{
							IsGreaterInPosition = false;
						}
						else
						{
							// Equal trailing numbers fall back to the third character of each
							// original string.
							char[] CharArray1 = StringToComapre.ToCharArray();
							char[] CharArray2 = StringComapreWith.ToCharArray();
							if (IsNumeric(Conversions.ToString(CharArray1[2])) & IsNumeric(Conversions.ToString(CharArray2[2])))
							{
								if (Math.Abs(Conversion.Val(CharArray1[2].ToString())) > Math.Abs(Conversion.Val(CharArray2[2].ToString())))
								{
									IsGreaterInPosition = true;
								}
								else
								{
									IsGreaterInPosition = false;
								}
							}
							else if (Strings.UCase(CharArray1[2]) > Strings.UCase(CharArray2[2]))
							{
								IsGreaterInPosition = true;
							}
							else
							{
								IsGreaterInPosition = false;
							}
						}
					}
					else if (Operators.CompareString(Strings.UCase(SecondPartOfArgument2), Strings.UCase(SecondPartOfArgument1), false) > 0)
					{
						IsGreaterInPosition = true;
					}
					else
					{
						IsGreaterInPosition = false;
					}
				}
			}
			else if (Operators.CompareString(Strings.UCase(StringToComapre), Strings.UCase(StringComapreWith), false) > 0)
			{
				IsGreaterInPosition = true;
			}
			else
			{
				IsGreaterInPosition = false;
			}
			return IsGreaterInPosition;
		}
		/// <summary>
		/// Puts both IDs through Array.Sort with CustomComparator and returns true when
		/// StringComapreWith sorts first, meaning StringToComapre ranks after it. Equal strings
		/// give false, since the first element then equals StringToComapre either way.
		/// </summary>
		public bool IsItemIDGreaterInPosition(string StringToComapre, string StringComapreWith)
		{
			bool IsGreaterInPosition = false;
			string[] ItemNumbers = { string.Empty, string.Empty };
			ItemNumbers[0] = StringToComapre;
			ItemNumbers[1] = StringComapreWith;
			Array.Sort(ItemNumbers, new CustomComparator());
			if (Operators.CompareString(ItemNumbers[0], StringToComapre, false) == 0)
			{
				IsGreaterInPosition = false;
			}
			else
			{
				IsGreaterInPosition = true;
			}
			return IsGreaterInPosition;
		}
		/// <summary>
		/// Converts only text containing "/" or parsing as an integer; anything else becomes 0.
		/// "3/4" gives 0.75, "12" gives 12, "abc" gives 0.
		/// </summary>
		public double TempCDouble(string input)
		{
			if (input.Contains("/") | IsNumeric(input))
			{
				return EvaluateToDouble(input);
			}
			else
			{
				return 0;
			}
		}
		/// <summary>
		/// Reads whole numbers, simple fractions and mixed numbers written with a dash: "1-1/2"
		/// splits on "-" into 1 and "1/2" and gives 1.5, while "3/4" gives 0.75. Empty text and "0"
		/// give 0, and a fraction whose numerator isn't an integer gives 0.
		/// </summary>
		public double EvaluateToDouble(string CDia)
		{
			string VarString;
			string[] TempString;
			string TempPart1;
			string TempPart2;
			double TempCDia = default;
			var TmpValue = CDia.Trim();
			if (Operators.CompareString(TmpValue, "", false) == 0)
			{
				TempCDia = 0;
			}
			else if (Operators.CompareString(TmpValue, "0", false) == 0)
			{
				TempCDia = 0;
			}
			else if (IsNumeric(TmpValue))
			{
				if (TmpValue.Contains(","))
				{
					TmpValue = TmpValue.Replace(",", ".");
				}
				TempCDia = Conversions.ToDouble(TmpValue);
			}
			else if (!IsNumeric(TmpValue))
			{
				// Exactly one "-" means a whole part followed by a fraction.
				TempString = Strings.Split(TmpValue, "-", -1, CompareMethod.Binary);
				if (Information.UBound(TempString, 1) == 1)
				{
					VarString = TempString[0];
					TempString = Strings.Split(TempString[1], "/", -1, CompareMethod.Binary);
					TempPart1 = TempString[0];
					TempPart2 = TempString[1];
					TempCDia = Conversions.ToDouble(VarString) + Conversions.ToDouble(TempPart1) / Conversions.ToDouble(TempPart2);
				}
				else
				{
					TempString = Strings.Split(TmpValue, "/", -1, CompareMethod.Binary);
					TempPart1 = TempString[0];
					if (!IsNumeric(TempPart1))
					{
						TempCDia = 0;
					}
					else
					{
						TempPart2 = TempString[1];
						TempCDia = Conversions.ToDouble(TempPart1) / Conversions.ToDouble(TempPart2);
					}
				}
			}
			return TempCDia;
		}
		/// <summary>
		/// Splits trimmed text into a leading and a trailing part. Text that is an integer goes
		/// wholly into FirstPart; with a leading digit FirstPart is the longest integer prefix,
		/// e.g. "12AB" gives "12" and "AB"; with a trailing digit SecondPart is the longest integer
		/// suffix, e.g. "A10" gives "A" and "10"; otherwise only the first two characters are kept,
		/// "ABC" giving "A" and "B". An exception is swallowed, leaving whatever was set.
		/// </summary>
		public void SplitToTextAndNumberPart(string TextToSplit, ref string FirstPart, ref string SecondPart)
		{
			int i;
			int len;
			char[] str;
			try
			{
				FirstPart = "";
				SecondPart = "";
				TextToSplit = Strings.Trim(TextToSplit);
				len = Strings.Len(TextToSplit);
				if (IsNumeric(TextToSplit))
				{
					FirstPart = TextToSplit;
					return;
				}
				else if (IsNumeric(Strings.Left(TextToSplit, 1)))
				{
					int loopTo = len;
					for (i = 1; i <= loopTo; i++)
					{
						if (IsNumeric(Strings.Left(TextToSplit, i)))
						{
							FirstPart = Strings.Left(TextToSplit, i);
							SecondPart = Strings.Right(TextToSplit, len - i);
						}
					}
				}
				else if (IsNumeric(Strings.Right(TextToSplit, 1)))
				{
					int loopTo1 = len;
					for (i = 1; i <= loopTo1; i++)
					{
						if (IsNumeric(Strings.Right(TextToSplit, i)))
						{
							SecondPart = Strings.Right(TextToSplit, i);
							FirstPart = Strings.Left(TextToSplit, len - i);
						}
					}
				}
				else
				{
					str = TextToSplit.ToCharArray();
					FirstPart = Strings.Left(TextToSplit, 1);
					if (len > 1)
					{
						SecondPart = Conversions.ToString(str[1]);
					}
				}
			}
			catch (Exception ex)
			{
			}
		}
	}
}
