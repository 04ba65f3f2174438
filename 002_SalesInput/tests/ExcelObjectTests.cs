/*
 * Runs ExcelObject on copies of .xls templates and reads each saved file back with NPOI to check
 * values, sheet names, protection and fill. The constructor gives each test instance its own
 * temporary folder and Dispose deletes it with its contents, so copies from different tests do not
 * share a folder. CopyTemplate locates templates relative to this source file's path, filled in at
 * the call site through CallerFilePath, so the src tree must be present where the tests run.
 */
using System;
using System.IO;
using System.Runtime.CompilerServices;

using CommonProcessLib.ExcelOutput;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using Xunit;

namespace SalesInput.Tests
{
    /// <summary>
    /// ExcelObject のテスト（テンプレートの複写に書き込み、NPOI で読み戻す）
    /// </summary>
    public class ExcelObjectTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "ExcelObjectTests_" + Guid.NewGuid().ToString("N"));

        public ExcelObjectTests()
        {
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        #region 共通
        /// <summary>
        /// テンプレート（src/PayMaster 配下）を一時フォルダへ複写する
        /// </summary>
        private string CopyTemplate(string folder, string fileName, [CallerFilePath] string testFilePath = "")
        {
            // File.Copy without overwrite throws if the template is missing or a file of that name
            // already exists in the folder.
            string template = Path.Combine(Path.GetDirectoryName(testFilePath), "..", "src", "PayMaster", folder, fileName);
            string path = Path.Combine(_dir, fileName);
            File.Copy(template, path);
            return path;
        }
        #endregion

        [Fact]
        public void 納品書_シートを複写して名前を付け_テンプレートのシートを削除する()
        {
            string path = CopyTemplate("SalesInputExcel", "納品書テンプレート.xls");

            ExcelObject excel = new ExcelObject(false, false, path);
            // Arguments are column then row, one-based: column 4, row 2 reads back as row index 1,
            // cell 3, and column 33, row 3 as row index 2, cell 32. The apostrophe keeps 0123 as
            // text and is not itself stored, while 12 comes back as a number.
            excel.SetTextForRange(4, 2, 4, 2, "'0123");
            excel.SetSheetName("1");
            excel.ExcelSheetCopy(2);
            excel.SetSheetName("2");
            excel.SetTextForRange(4, 2, 4, 2, "2枚目");
            excel.SetTextForRange(33, 3, 33, 3, "12");
            excel.DeleteSheet("納品書テンプレート (2)");
            int sheetCount = excel.getSheetCount();
            for (int i = 0; i < sheetCount; i++)
            {
                // Sheets are activated from 1, hence i + 1; an empty password still leaves Protect
                // true on both sheets.
                excel.ActivateSheet(i + 1);
                excel.setSheetProtection(string.Empty);
            }
            excel.ExcelSave();
            excel.ActivateSheet(1);
            excel.Visible(true);
            excel.Release();

            HSSFWorkbook book = FormTestSupport.ReadBook(path);
            Assert.Equal(2, sheetCount);
            Assert.Equal(2, book.NumberOfSheets);
            Assert.Equal("1", book.GetSheetName(0));
            Assert.Equal("2", book.GetSheetName(1));
            Assert.Equal("0123", book.GetSheetAt(0).GetRow(1).GetCell(3).StringCellValue);
            Assert.Equal("2枚目", book.GetSheetAt(1).GetRow(1).GetCell(3).StringCellValue);
            Assert.Equal(12d, book.GetSheetAt(1).GetRow(2).GetCell(32).NumericCellValue);
            Assert.True(book.GetSheetAt(0).Protect);
            Assert.True(book.GetSheetAt(1).Protect);
        }

        [Fact]
        public void 入金金額突合せ_範囲に値と配列を書き_一行おきに塗りつぶす()
        {
            string path = CopyTemplate("PaymentDiffExcel", "PaymentDiffExcel.xls");

            ExcelObject excel = new ExcelObject(false, false, path);
            excel.setRangeValue("C3", "C3", "2024/04/01");
            // Array rows map to sheet rows 9 and 10 starting at column B, so 1500m lands in D9 and
            // reads back as the number 1500.
            excel.setRangeValue("B9", "J10", new object[,] { { 1, "請求先A", 1500m }, { 1, "請求先A", null } });
            excel.SetLine("B9", "J9");
            // Of the two rows, B9 stays unfilled and J10 is solid-filled, matching shading on
            // every other row.
            excel.SetLine("B10", "J10");
            excel.ExcelSave();
            excel.Release();

            ISheet sheet = FormTestSupport.ReadBook(path).GetSheetAt(0);
            Assert.Equal("2024/04/01", sheet.GetRow(2).GetCell(2).StringCellValue);
            Assert.Equal(1d, sheet.GetRow(8).GetCell(1).NumericCellValue);
            Assert.Equal("請求先A", sheet.GetRow(9).GetCell(2).StringCellValue);
            Assert.Equal(1500d, sheet.GetRow(8).GetCell(3).NumericCellValue);
            Assert.Equal(FillPattern.NoFill, sheet.GetRow(8).GetCell(1).CellStyle.FillPattern);
            Assert.Equal(FillPattern.SolidForeground, sheet.GetRow(9).GetCell(9).CellStyle.FillPattern);
        }
    }
}
