/*
 * Tests for the payment matching form: exporting expected and received payments per billing
 * customer to an .xls, and the start and end dates of the period. The export test inserts its own
 * billing, customer, slip, detail and payment rows, sets the period, clicks the output button
 * inside FormTestSupport.Run with the SaveAs responder so the save dialog is filled in, and reads
 * the sheet back with NPOI. Cleanup runs before the inserts and again in finally, so leftovers
 * from an aborted run cannot change the results.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using CommonControlsLib.Controls;
using NPOI.SS.UserModel;
using PaymentDiff;
using Xunit;
using static SalesInput.Tests.FormTestSupport;

namespace SalesInput.Tests
{
    /// <summary>
    /// 入金金額突合せのテスト。表示が必要です(xvfb-run -a)。
    /// </summary>
    [Collection(FormTestSupport.Globals)]
    public class PaymentDiffTests
    {
        /// <summary>
        /// Two billing numbers reserved for these tests; A has slips and payments, B has payments
        /// only.
        /// </summary>
        private const int 請求先A = 990301;
        private const int 請求先B = 990302;

        /// <summary>
        /// 出力で保存先を指定すると、期間と請求先(C3～C5)、請求先ごとの入金予定(送付対象のみ、期間内、
        /// 請求日ごとに明細の税込み金額を合計)と入金(同日・同備考を合計)を9行目から B～J 列に書いた .xls ができる
        /// </summary>
        [Fact]
        public void 出力_請求先ごとの入金予定と入金をエクセルに書く()
        {
            FormTestSupport.UseProgramSettings();
            // A new GUID in the file name keeps parallel or repeated runs from writing to the same
            // file.
            string path = Path.Combine(Path.GetTempPath(), "入金金額突合せ_" + Guid.NewGuid().ToString("N") + ".xls");
            string[] cleanup =
            {
                $"delete from 請求先マスター where 請求先no in ({請求先A}, {請求先B})",
                $"delete from 顧客マスター where 顧客id = {請求先A}",
                "delete from 売上明細テーブル where 伝票番号 between 990301 and 990304",
                "delete from 売上管理テーブル where 伝票番号 between 990301 and 990304",
                $"delete from 入金情報テーブル where 請求先no in ({請求先A}, {請求先B})",
            };
            FormTestSupport.Sql(cleanup);
            FormTestSupport.Sql(
                $"insert into 請求先マスター (請求先no, 請求先名) values ({請求先A}, '突合せ請求先A'), ({請求先B}, '突合せ請求先B')",
                $"insert into 顧客マスター (顧客id, 会社名) values ({請求先A}, '突合せ商事')",
                "insert into 売上管理テーブル (伝票番号, \"顧客ID\", 請求先no, 請求日, 入金予定日, 送付状態) values" +
                $" (990301, {請求先A}, {請求先A}, '1999-01-31', '1999-02-10', 1)," +
                $" (990302, {請求先A}, {請求先A}, '1999-02-28', '1999-02-28', 1)," +
                $" (990303, {請求先A}, {請求先A}, '1999-02-15', '1999-02-15', 0)," +
                $" (990304, {請求先A}, {請求先A}, '1999-02-28', '1999-03-01', 1)",
                "insert into 売上明細テーブル (伝票番号, 詳細番号, 数量, 税込み単価) values" +
                " (990301, 1, 2, 1050), (990301, 2, 1, 500), (990303, 1, 1, 100), (990304, 1, 1, 100)",
                "insert into 入金情報テーブル (請求先no, 入金日, 入金金額, 備考) values" +
                $" ({請求先A}, '1999-02-12', 1000, '振込'), ({請求先A}, '1999-02-12', 600, '振込')," +
                $" ({請求先B}, '1999-02-20', 3000, '現金'), ({請求先B}, '1999-03-01', 99, '期間外')");
            try
            {
                List<string> messages;
                using (PaymentDiffForm form = new PaymentDiffForm())
                {
                    form.Show();
                    Get<CustomDateTimePicker>(form, "dtp_Start").Value = new DateTime(1999, 2, 1);
                    Get<CustomDateTimePicker>(form, "dtp_End").Value = new DateTime(1999, 2, 28);
                    // The click opens the save dialog, and SaveAs types the path and presses Save
                    // as a user would.
                    messages = FormTestSupport.Run(() => Get<Button>(form, "btn_Output").PerformClick(), FormTestSupport.SaveAs(path));
                }

                Assert.Empty(messages);
                ISheet sheet = ReadBook(path).GetSheetAt(0);
                // Cells are addressed like "C3"; a missing row or cell reads as "", and numbers
                // are turned into text so every cell compares as a string.
                Func<string, string> cell = address =>
                {
                    NPOI.SS.Util.CellReference reference = new NPOI.SS.Util.CellReference(address);
                    ICell c = sheet.GetRow(reference.Row)?.GetCell(reference.Col);
                    return c == null ? "" : c.CellType == CellType.Numeric ? c.NumericCellValue.ToString() : c.StringCellValue;
                };
                // One output row as the cells B to J joined with "|", so an empty row reads as
                // eight separators.
                Func<int, string> row = r => string.Join("|", "BCDEFGHIJ".Select(col => cell(col.ToString() + r)));

                Assert.Equal(new[] { "1999/02/01", "1999/02/28", "全て" }, new[] { cell("C3"), cell("C4"), cell("C5") });
                // 990301 is included because its due date 1999-02-10 is in the period although its
                // billing date is 1999-01-31; its details total 2×1050 + 1×500 = 2600, and A's two
                // payments on 1999-02-12 with the same note add up to 1000 + 600 = 1600.
                Assert.Equal($"{請求先A}|突合せ請求先A|突合せ商事|1999/01/31|1999/02/10|2600|1999/02/12|1600|振込", row(9));
                // 990302 has no detail rows, so its amount is 0, and with A's payments already
                // used on row 9 the payment columns stay empty.
                Assert.Equal($"{請求先A}|突合せ請求先A|突合せ商事|1999/02/28|1999/02/28|0|||", row(10));
                // B has no slips and no customer row, so only the payment columns are filled; its
                // payment on 1999-03-01 is outside the period and left out.
                Assert.Equal($"{請求先B}|突合せ請求先B|||||1999/02/20|3000|現金", row(11));
                Assert.Equal("||||||||", row(12));
            }
            finally
            {
                // Cleanup also runs when an assertion fails; File.Delete does nothing if the file
                // was never written.
                FormTestSupport.Sql(cleanup);
                File.Delete(path);
            }
        }

        /// <summary>
        /// 開いたときは請求先が「全て」(先頭)、期間が今月。開始日を終了日より後にすると終了日が開始日の1か月後の前日に、
        /// 終了日を開始日より前にすると開始日が終了日の1か月前になる。なお開始が終了より後なら出力はエラー
        /// </summary>
        [Fact]
        public void 期間_今月が初期値で逆転は自動調整かエラー()
        {
            FormTestSupport.UseProgramSettings();
            using (PaymentDiffForm form = new PaymentDiffForm())
            {
                form.Show();
                CustomComboBox customers = Get<CustomComboBox>(form, "cmb_CustomersData");
                CustomDateTimePicker start = Get<CustomDateTimePicker>(form, "dtp_Start");
                CustomDateTimePicker end = Get<CustomDateTimePicker>(form, "dtp_End");
                DateTime today = DateTime.Today;

                Assert.Equal("全て", customers.SelectedItem.Name);
                Assert.Equal(0, customers.SelectedIndex);
                // The start date defaults to the first day of the current month and the end date
                // to the day before the next month's first day.
                Assert.Equal(new DateTime(today.Year, today.Month, 1), start.Value);
                Assert.Equal(new DateTime(today.Year, today.Month, 1).AddMonths(1).AddDays(-1), end.Value);

                end.Value = new DateTime(2013, 1, 31);
                // Moving the start after the end pulls the end along: 2013-02-15 plus one month is
                // 2013-03-15, and one day less gives 2013-03-14.
                start.Value = new DateTime(2013, 2, 15);
                Assert.Equal(new DateTime(2013, 3, 14), end.Value);

                // Moving the end before the start 2013-02-15 sets the start one month back from
                // the end, so 2013-02-10 gives 2013-01-10.
                end.Value = new DateTime(2013, 2, 10);
                Assert.Equal(new DateTime(2013, 1, 10), start.Value);

                //日数の差が0日(時刻だけ逆転)は自動調整されず、出力がエラーにする
                end.Value = new DateTime(2013, 1, 10);
                start.Value = new DateTime(2013, 1, 10, 12, 0, 0);
                Assert.Equal(new DateTime(2013, 1, 10), end.Value);
                // Run returns the message box text shown by the output button while the start is
                // still twelve hours after the end.
                List<string> messages = FormTestSupport.Run(() => Get<Button>(form, "btn_Output").PerformClick());
                Assert.Equal(new[] { "終了日付が開始日付よりも小さいです" }, messages);
            }
        }
    }
}
