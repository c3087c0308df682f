using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using NPOI.HSSF.UserModel;
using SpreadsheetGear;
using SpreadsheetGear.Data;
using Xunit;

namespace AuditaNET.Tests.Core
{
    /// <summary>The Article 69 Excel report's steps (CLS_Articulo69BAL.CreateExcelReport) write a real .xls file.</summary>
    public class SpreadsheetTests
    {
        [Fact]
        public void ReportSheetIsSavedAsExcel8()
        {
            var dt = new DataTable("Proveedores");
            dt.Columns.Add("RFC");
            dt.Columns.Add("Importe", typeof(decimal));
            dt.Rows.Add("EKU9003173C9", 1160.5m);
            dt.Rows.Add("URE180429TM6", 20m);
            string path = Path.Combine(Path.GetTempPath(), "sat001_art69.xls");

            IWorkbook workbook = Factory.GetWorkbook(CultureInfo.CurrentCulture);
            IWorksheet worksheet = workbook.Worksheets[0];
            IRange r = worksheet.Cells["A1"];
            r.CopyFromDataTable(dt, SetDataFlags.None);
            r["A1:B1"].Font.Bold = true;
            r["A1:B1"].Interior.Color = Color.LightGray;
            r["B2:B3"].EntireColumn.NumberFormat = "#,##0.00";
            worksheet.UsedRange.Columns.AutoFit();
            worksheet.Name = dt.TableName;
            workbook.SaveAs(path, FileFormat.Excel8);
            workbook.Close();

            using (var stream = File.OpenRead(path))
            {
                var book = new HSSFWorkbook(stream);
                var sheet = book.GetSheetAt(0);
                Assert.Equal("Proveedores", sheet.SheetName);
                Assert.Equal("RFC", sheet.GetRow(0).GetCell(0).StringCellValue);
                Assert.True(sheet.GetRow(0).GetCell(1).CellStyle.GetFont(book).Boldweight >= 700);
                Assert.Equal("URE180429TM6", sheet.GetRow(2).GetCell(0).StringCellValue);
                Assert.Equal(1160.5, sheet.GetRow(1).GetCell(1).NumericCellValue);
                Assert.Equal("#,##0.00", sheet.GetRow(1).GetCell(1).CellStyle.GetDataFormatString());
            }
        }
    }
}
