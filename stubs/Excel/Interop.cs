// Stand-in for Excel's object model (Microsoft.Office.Interop.Excel), which needs Excel itself: an in-memory
// workbook with the members that the add-in calls. Addresses ("B2", "A1:C9") resolve against the active sheet.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlInsertShiftDirection { xlShiftToRight = -4161, xlShiftDown = -4121 }
    public enum XlDirection { xlDown = -4121, xlToLeft = -4159, xlToRight = -4161, xlUp = -4162 }
    public enum XlCellType { xlCellTypeLastCell = 11 }

    public delegate void AppEvents_SheetActivateEventHandler(object Sh);
    public delegate void AppEvents_WorkbookBeforeCloseEventHandler(Workbook Wb, ref bool Cancel);

    public class Application
    {
        public event AppEvents_SheetActivateEventHandler SheetActivate;
        public event AppEvents_WorkbookBeforeCloseEventHandler WorkbookBeforeClose;
        public Workbook ActiveWorkbook { get; internal set; }
        public Worksheet ActiveSheet { get { return ActiveWorkbook.ActiveSheet; } }
        /// <summary>
        /// Excel numbers its Worksheets collection from 1, but this is a List, so the first sheet
        /// is Worksheets[0] here.
        /// </summary>
        public List<Worksheet> Worksheets { get { return ActiveWorkbook.Worksheets; } }
        Range selection;

        /// <summary>The selected range; A1 of the active sheet until something is selected.</summary>
        public Range Selection { get { return selection ?? ActiveSheet.Range("A1"); } internal set { selection = value; } }
        public Range Cells { get { return ActiveSheet.Cells; } }
        public Range Rows { get { return Cells.Rows; } }
        public Range Columns { get { return Cells.Columns; } }

        public Range Range(object Cell1, object Cell2 = null) { return ActiveSheet.Range(Cell1, Cell2); }

        /// <summary>Opens a workbook with one sheet per name, the first one active.</summary>
        public Workbook OpenWorkbook(params string[] sheetNames)
        {
            ActiveWorkbook = new Workbook { Application = this };
            foreach (var name in sheetNames)
                ActiveWorkbook.Worksheets.Add(new Worksheet { Name = name, Workbook = ActiveWorkbook });
            ActiveWorkbook.ActiveSheet = ActiveWorkbook.Worksheets[0];
            return ActiveWorkbook;
        }

        internal void OnSheetActivate(Worksheet sheet) { if (SheetActivate != null) SheetActivate(sheet); }

        internal bool OnWorkbookBeforeClose(Workbook book)
        {
            bool cancel = false;
            if (WorkbookBeforeClose != null) WorkbookBeforeClose(book, ref cancel);
            return !cancel;
        }
    }

    public class Workbook
    {
        public Application Application { get; internal set; }
        public List<Worksheet> Worksheets { get; } = new List<Worksheet>();
        public Worksheet ActiveSheet { get; internal set; }

        /// <summary>Raises WorkbookBeforeClose; false when a handler cancelled the close.</summary>
        public bool Close() { return Application.OnWorkbookBeforeClose(this); }
    }

    public class Worksheet
    {
        internal const int MaxRows = 1048576, MaxColumns = 16384;
        readonly Dictionary<Tuple<int, int>, object> values = new Dictionary<Tuple<int, int>, object>();
        public string Name { get; set; }
        public Workbook Workbook { get; internal set; }
        public Range Cells { get { return new Range(this, 1, 1, MaxRows, MaxColumns); } }

        public void Activate()
        {
            Workbook.ActiveSheet = this;
            Workbook.Application.OnSheetActivate(this);
        }

        /// <summary>One address ("B2", "A1:C9") or two corners, each an address or a Range; an address that can't be parsed throws.</summary>
        public Range Range(object Cell1, object Cell2 = null)
        {
            var corners = new[] { Cell1, Cell2 ?? Cell1 }.SelectMany(c => c is Range ? new[] { (Range)c } : ((string)c).Split(':').Select(Parse)).ToList();
            return new Range(this, corners.Min(c => c.Row), corners.Min(c => c.Column), corners.Max(c => c.LastRow), corners.Max(c => c.LastColumn));
        }

        Range Parse(string address)
        {
            // Only single A1-style cells, with optional $ signs, are read here. Whole columns or
            // rows such as "A:A" or "1:1" and defined names, which Excel accepts, throw here.
            var match = Regex.Match(address.Trim().ToUpperInvariant(), @"^\$?([A-Z]{1,3})\$?(\d+)$");
            int row, column = match.Success ? ColumnNumber(match.Groups[1].Value) : 0;
            // Excel rejects a bad address with a COMException, while this stub throws
            // ArgumentException.
            if (!match.Success || !int.TryParse(match.Groups[2].Value, out row) || row < 1 || row > MaxRows || column > MaxColumns)
                throw new ArgumentException("Not a cell address: " + address);
            return new Range(this, row, column);
        }

        internal static int ColumnNumber(string letters) { return letters.Aggregate(0, (n, c) => n * 26 + c - 'A' + 1); }

        internal object this[int row, int column]
        {
            get { object value; return values.TryGetValue(Tuple.Create(row, column), out value) ? value : null; }
            set { if (value == null || value as string == "") values.Remove(Tuple.Create(row, column)); else values[Tuple.Create(row, column)] = value; }
        }

        /// <summary>The corner of the used area: the last row and the last column that hold a value.</summary>
        internal Range LastCell
        {
            get { return new Range(this, values.Keys.Select(k => k.Item1).DefaultIfEmpty(1).Max(), values.Keys.Select(k => k.Item2).DefaultIfEmpty(1).Max()); }
        }

        internal void InsertRows(int first, int count)
        {
            foreach (var cell in values.Where(v => v.Key.Item1 >= first).OrderByDescending(v => v.Key.Item1).ToList())
            {
                values.Remove(cell.Key);
                if (cell.Key.Item1 + count <= MaxRows)
                    values[Tuple.Create(cell.Key.Item1 + count, cell.Key.Item2)] = cell.Value;
            }
        }
    }

    public class Range : IEnumerable
    {
        readonly Worksheet sheet;
        readonly int countBy; // 0 cells, 1 rows, 2 columns
        internal readonly int LastRow, LastColumn;

        internal Range(Worksheet sheet, int row, int column, int lastRow = 0, int lastColumn = 0, int countBy = 0)
        {
            this.sheet = sheet;
            Row = row;
            Column = column;
            LastRow = Math.Max(row, lastRow);
            LastColumn = Math.Max(column, lastColumn);
            this.countBy = countBy;
        }

        public int Row { get; }
        public int Column { get; }
        public int Count
        {
            get { long rows = LastRow - Row + 1, columns = LastColumn - Column + 1; return (int)(countBy == 1 ? rows : countBy == 2 ? columns : rows * columns); }
        }
        public Range Rows { get { return new Range(sheet, Row, Column, LastRow, LastColumn, 1); } }
        public Range Columns { get { return new Range(sheet, Row, Column, LastRow, LastColumn, 2); } }
        public Range EntireRow { get { return new Range(sheet, Row, 1, LastRow, Worksheet.MaxColumns, 1); } }

        /// <summary>The top-left cell's value; setting fills every cell.</summary>
        public object Value2
        {
            // For a range of several cells Excel returns a two-dimensional array, while this stub
            // gives only the top-left value.
            get { return sheet[Row, Column]; }
            set { foreach (Range cell in this) sheet[cell.Row, cell.Column] = value; }
        }

        /// <summary>A cell counted from this range's top-left corner; the column is a number or letters.</summary>
        public Range this[object RowIndex, object ColumnIndex = null]
        {
            get
            {
                int column = ColumnIndex == null ? 1 : ColumnIndex is string ? Worksheet.ColumnNumber(((string)ColumnIndex).ToUpperInvariant()) : Convert.ToInt32(ColumnIndex);
                return new Range(sheet, Row + Convert.ToInt32(RowIndex) - 1, Column + column - 1);
            }
        }

        public object Select()
        {
            sheet.Workbook.Application.Selection = this;
            return true;
        }

        public object Insert(object Shift = null)
        {
            // Shift is ignored: whole rows are always pushed down across every column, whereas
            // Excel shifts only the range's own cells, and to the right when asked.
            sheet.InsertRows(Row, LastRow - Row + 1);
            return true;
        }

        /// <summary>
        /// Type and Value are ignored, and the last cell is worked out from the cells that hold a
        /// value now; Excel's last cell can stay on cleared cells until the workbook is saved.
        /// </summary>
        public Range SpecialCells(XlCellType Type, object Value = null) { return sheet.LastCell; }

        /// <summary>Like Ctrl+arrow: to the end of a run of filled cells, else to the next filled cell or the sheet's edge.</summary>
        public Range End(XlDirection Direction)
        {
            int dr = Direction == XlDirection.xlDown ? 1 : Direction == XlDirection.xlUp ? -1 : 0;
            int dc = Direction == XlDirection.xlToRight ? 1 : Direction == XlDirection.xlToLeft ? -1 : 0;
            Func<int, int, bool> inside = (r, c) => r >= 1 && c >= 1 && r <= Worksheet.MaxRows && c <= Worksheet.MaxColumns;
            int row = Row, column = Column;
            bool run = sheet[row, column] != null && inside(row + dr, column + dc) && sheet[row + dr, column + dc] != null;
            while (inside(row + dr, column + dc))
            {
                row += dr;
                column += dc;
                bool filled = sheet[row, column] != null;
                if (run && !filled)
                    return new Range(sheet, row - dr, column - dc);
                if (!run && filled)
                    break;
            }
            return new Range(sheet, row, column);
        }

        public IEnumerator GetEnumerator()
        {
            for (int row = Row; row <= LastRow; row++)
                for (int column = Column; column <= LastColumn; column++)
                    yield return new Range(sheet, row, column);
        }
    }
}
