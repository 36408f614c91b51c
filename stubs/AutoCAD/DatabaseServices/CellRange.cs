// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.CellRange: cells of a table (a cell, a row, a
// column or a block), with the custom data and content colour kept on them.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Colors;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class CellRange
    {
        internal readonly Table T;
        internal readonly int R0, C0, R1, C1;
        internal CellRange(Table t, int r0, int c0, int r1, int c1) { T = t; R0 = r0; C0 = c0; R1 = r1; C1 = c1; }
        public static CellRange Create(Table table, int topRow, int leftColumn, int bottomRow, int rightColumn) => new CellRange(table, topRow, leftColumn, bottomRow, rightColumn);
        public int TopRow => R0;
        public int LeftColumn => C0;
        public int BottomRow => R1;
        public int RightColumn => C1;
        /// <summary>A cell; a column of -1 gives the whole row, a row of -1 the whole column.</summary>
        public Cell this[int row, int column] => new Cell(T, row, column);
        internal virtual string Where => $"{R0},{C0}";

        /// <summary>Stores a value under a key; enums of other assemblies are kept as their number.</summary>
        public void SetCustomData(string key, object data) =>
            T.Bag("Custom", true)[Where + "|" + key] = data is Enum e && e.GetType().Assembly != typeof(CellRange).Assembly ? Convert.ToInt32(e) : data;
        public object GetCustomData(string key) =>
            T.Bag("Custom").TryGetValue(Where + "|" + key, out var v) ? v : throw new Runtime.Exception(Runtime.ErrorStatus.KeyNotFound);

        /// <summary>The colour of the range's first cell; setting it colours every cell of the range.</summary>
        public Color ContentColor
        {
            get => T.Bag("Colors").TryGetValue($"{First.r},{First.c}|", out var v) ? (Color)v : Color.FromColorIndex(ColorMethod.ByBlock, 0);
            set { foreach (var (r, c) in Each()) T.Bag("Colors", true)[$"{r},{c}|"] = value; }
        }
        public double TextHeight { get => T.Get("TextHeight", 0.18); set => T.Set("TextHeight", value); }
        public CellAlignment Alignment { get; set; } = CellAlignment.MiddleLeft;
        public string Style { get; set; } = "";
        private (int r, int c) First => (Math.Max(R0, 0), Math.Max(C0, 0));
        private IEnumerable<(int, int)> Each()
        {
            int r0 = R0 < 0 ? 0 : R0, r1 = R0 < 0 ? T.Grid.Count - 1 : R1, c0 = C0 < 0 ? 0 : C0, c1 = C0 < 0 ? T.Grid[0].Count - 1 : C1;
            for (int r = r0; r <= r1; r++) for (int c = c0; c <= c1; c++) yield return (r, c);
        }
    }
    public enum CellAlignment { TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6, BottomLeft = 7, BottomCenter = 8, BottomRight = 9 }
}
