// Stand-in for SpreadsheetGear (not served): a small working replacement with only the members 001 uses
// (CLS_Articulo69BAL's Excel reports). It keeps the workbook as an NPOI HSSF workbook and saves it as a real
// Excel 97-2003 (.xls, FileFormat.Excel8) file. Ranges take A1-style addresses ("A1", "B2:D9", "A:C").
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using NPOI.HSSF.UserModel;
using NPOI.HSSF.Util;
using NPOI.SS.UserModel;
using SpreadsheetGear.Data;

namespace SpreadsheetGear.Data
{
    public enum SetDataFlags { None }
}

namespace SpreadsheetGear
{
    public enum FileFormat { Excel8 }

    public static class Factory
    {
        public static IWorkbook GetWorkbook(CultureInfo cultureInfo)
        {
            return new Workbook();
        }
    }

    public interface IWorkbook
    {
        IWorksheets Worksheets { get; }
        void SaveAs(string filename, FileFormat fileFormat);
        void Close();
    }

    public interface IWorksheets
    {
        IWorksheet this[int index] { get; }
        IWorksheet Add();
    }

    public interface IWorksheet
    {
        string Name { get; set; }
        IRange Cells { get; }
        IRange UsedRange { get; }
    }

    public interface IRange
    {
        IRange this[string address] { get; }
        IRange EntireColumn { get; }
        IRange Columns { get; }
        IFont Font { get; }
        IInterior Interior { get; }
        string NumberFormat { get; set; }
        void AutoFit();
        void CopyFromDataTable(DataTable dataTable, SetDataFlags flags);
    }

    public interface IFont
    {
        bool Bold { get; set; }
    }

    public interface IInterior
    {
        System.Drawing.Color Color { get; set; }
    }

    internal sealed class Workbook : IWorkbook, IWorksheets
    {
        internal readonly HSSFWorkbook Book = new HSSFWorkbook();
        private readonly List<Worksheet> sheets = new List<Worksheet>();
        private readonly Dictionary<string, ICellStyle> styles = new Dictionary<string, ICellStyle>();

        public Workbook()
        {
            Add();
        }

        public IWorksheets Worksheets { get { return this; } }

        public IWorksheet this[int index] { get { return sheets[index]; } }

        public IWorksheet Add()
        {
            var sheet = new Worksheet(this, Book.CreateSheet("Sheet" + (sheets.Count + 1)));
            sheets.Add(sheet);
            return sheet;
        }

        public void SaveAs(string filename, FileFormat fileFormat)
        {
            using (var stream = new FileStream(filename, FileMode.Create, FileAccess.Write))
            {
                Book.Write(stream);
            }
        }

        public void Close()
        {
            Book.Close();
        }

        // One cell style per combination (a .xls file holds about 4000 styles).
        internal ICellStyle Style(ICell cell, bool? bold, short? color, string format)
        {
            ICellStyle old = cell.CellStyle;
            NPOI.SS.UserModel.IFont oldFont = old.GetFont(Book);
            bool b = bold ?? oldFont.Boldweight >= (short)FontBoldWeight.Bold;
            short c = color ?? (old.FillPattern == FillPattern.SolidForeground ? old.FillForegroundColor : (short)-1);
            short f = format != null ? Book.CreateDataFormat().GetFormat(format) : old.DataFormat;
            string key = b + "|" + c + "|" + f;
            ICellStyle style;
            if (!styles.TryGetValue(key, out style))
            {
                style = Book.CreateCellStyle();
                style.DataFormat = f;
                if (c >= 0)
                {
                    style.FillForegroundColor = c;
                    style.FillPattern = FillPattern.SolidForeground;
                }
                if (b)
                {
                    NPOI.SS.UserModel.IFont font = Book.CreateFont();
                    font.Boldweight = (short)FontBoldWeight.Bold;
                    style.SetFont(font);
                }
                styles[key] = style;
            }
            return style;
        }

        internal short Palette(System.Drawing.Color color)
        {
            HSSFColor near = Book.GetCustomPalette().FindSimilarColor(color.R, color.G, color.B);
            return near.Indexed;
        }
    }

    internal sealed class Worksheet : IWorksheet
    {
        internal readonly Workbook Book;
        internal readonly ISheet Sheet;

        public Worksheet(Workbook book, ISheet sheet)
        {
            Book = book;
            Sheet = sheet;
        }

        public string Name
        {
            get { return Sheet.SheetName; }
            set { Book.Book.SetSheetName(Book.Book.GetSheetIndex(Sheet), value); }
        }

        public IRange Cells { get { return new Range(this, 0, 0, 65535, 255); } }

        public IRange UsedRange
        {
            get
            {
                int lastCol = 0;
                for (int r = Sheet.FirstRowNum; r <= Sheet.LastRowNum; r++)
                {
                    IRow row = Sheet.GetRow(r);
                    if (row != null && row.LastCellNum > lastCol) lastCol = row.LastCellNum;
                }
                return new Range(this, Sheet.FirstRowNum, 0, Math.Max(Sheet.LastRowNum, Sheet.FirstRowNum), Math.Max(lastCol - 1, 0));
            }
        }
    }

    internal sealed class Range : IRange, IFont, IInterior
    {
        private readonly Worksheet ws;
        private readonly int row1, col1, row2, col2;

        public Range(Worksheet ws, int row1, int col1, int row2, int col2)
        {
            this.ws = ws; this.row1 = row1; this.col1 = col1; this.row2 = row2; this.col2 = col2;
        }

        // An address is read relative to this range's top-left cell, as SpreadsheetGear does.
        public IRange this[string address]
        {
            get
            {
                string[] parts = address.Split(':');
                int r1, c1, r2, c2;
                Parse(parts[0], out r1, out c1);
                if (parts.Length > 1) Parse(parts[1], out r2, out c2); else { r2 = r1; c2 = c1; }
                if (r1 < 0) { r1 = 0; r2 = 65535 - row1; }
                return new Range(ws, row1 + r1, col1 + c1, row1 + r2, col1 + c2);
            }
        }

        private static void Parse(string cell, out int row, out int col)
        {
            cell = cell.Trim().Replace("$", "").ToUpperInvariant();
            int i = 0;
            col = 0;
            while (i < cell.Length && cell[i] >= 'A' && cell[i] <= 'Z') col = col * 26 + (cell[i++] - 'A' + 1);
            if (i == 0) throw new ArgumentException("Not an A1-style address: " + cell);
            col -= 1;
            row = i < cell.Length ? int.Parse(cell.Substring(i), CultureInfo.InvariantCulture) - 1 : -1;
        }

        public IRange EntireColumn { get { return new Range(ws, 0, col1, 65535, col2); } }

        public IRange Columns { get { return this; } }

        public IFont Font { get { return this; } }

        public IInterior Interior { get { return this; } }

        private IEnumerable<ICell> ExistingCells()
        {
            int last = Math.Min(row2, ws.Sheet.LastRowNum);
            for (int r = row1; r <= last; r++)
            {
                IRow row = ws.Sheet.GetRow(r);
                if (row == null) continue;
                for (int c = col1; c <= col2; c++)
                {
                    yield return row.GetCell(c) ?? row.CreateCell(c);
                }
            }
        }

        public bool Bold
        {
            get { return false; }
            set { foreach (ICell cell in ExistingCells()) cell.CellStyle = ws.Book.Style(cell, value, null, null); }
        }

        public System.Drawing.Color Color
        {
            get { return System.Drawing.Color.Empty; }
            set
            {
                short index = ws.Book.Palette(value);
                foreach (ICell cell in ExistingCells()) cell.CellStyle = ws.Book.Style(cell, null, index, null);
            }
        }

        public string NumberFormat
        {
            get { return null; }
            set { foreach (ICell cell in ExistingCells()) cell.CellStyle = ws.Book.Style(cell, null, null, value); }
        }

        // Sets each column's width from its longest text.
        public void AutoFit()
        {
            for (int c = col1; c <= col2; c++)
            {
                int longest = 0;
                for (int r = row1; r <= Math.Min(row2, ws.Sheet.LastRowNum); r++)
                {
                    ICell cell = ws.Sheet.GetRow(r)?.GetCell(c);
                    if (cell != null) longest = Math.Max(longest, cell.ToString().Length);
                }
                if (longest > 0) ws.Sheet.SetColumnWidth(c, Math.Min(255, longest + 2) * 256);
            }
        }

        // Writes the column names in the first row and the rows below, from this range's top-left cell.
        public void CopyFromDataTable(DataTable dataTable, SetDataFlags flags)
        {
            IRow header = ws.Sheet.GetRow(row1) ?? ws.Sheet.CreateRow(row1);
            for (int c = 0; c < dataTable.Columns.Count; c++)
            {
                header.CreateCell(col1 + c).SetCellValue(dataTable.Columns[c].ColumnName);
            }
            for (int r = 0; r < dataTable.Rows.Count; r++)
            {
                IRow row = ws.Sheet.GetRow(row1 + 1 + r) ?? ws.Sheet.CreateRow(row1 + 1 + r);
                for (int c = 0; c < dataTable.Columns.Count; c++)
                {
                    ICell cell = row.CreateCell(col1 + c);
                    object value = dataTable.Rows[r][c];
                    if (value == null || value == DBNull.Value) continue;
                    if (value is DateTime) cell.SetCellValue((DateTime)value);
                    else if (value is bool) cell.SetCellValue((bool)value);
                    else if (value is IConvertible && !(value is string) && !(value is char)) cell.SetCellValue(Convert.ToDouble(value, CultureInfo.InvariantCulture));
                    else cell.SetCellValue(value.ToString());
                }
            }
        }
    }
}
