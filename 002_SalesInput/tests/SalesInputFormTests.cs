/*
 * Tests for the sales input form, driven by reflection over its private controls and data. Each
 * test opens the form through Open, which removes and re-inserts a fixed set of master rows keyed
 * on 990501 and loads the program settings, and ends in Close, which closes the form without
 * confirmation and deletes those rows again. Fill selects the customer and salesperson and adds
 * lines directly to the grid and line data, and the tests then press buttons inside
 * FormTestSupport.Run so message boxes are recorded and answered. Registration and invoice tests
 * read the saved rows through DBAccess and the written .xls through NPOI, locating the file with
 * InvoicePath.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using CommonClassLib.Db;
using CommonControlsLib.Controls;
using CommonProcessLib.Types;
using DatType;
using DatType.MasterCustomerReg;
using DatType.SalesInput;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using Xunit;
using static SalesInput.Tests.FormTestSupport;

namespace SalesInput.Tests
{
    /// <summary>
    /// 売上入力画面の開く、明細の入力・コピー・貼り付け・削除、登録と納品書、閉じるのテスト。
    /// 表示が必要です(xvfb-run -a)。
    /// </summary>
    [Collection(FormTestSupport.Globals)]
    public class SalesInputFormTests
    {
        #region 共通

        /// <summary>
        /// One string with statements separated by semicolons, sent to Sql as a single statement;
        /// detail rows are deleted first because they are found through the slips of customer
        /// 990501, which the next statement removes.
        /// </summary>
        private const string Cleanup =
            "delete from 売上明細テーブル where 伝票番号 in (select 伝票番号 from 売上管理テーブル where \"顧客ID\" = 990501);" +
            "delete from 売上管理テーブル where \"顧客ID\" = 990501;" +
            "delete from 顧客マスター where 顧客id = 990501;" +
            "delete from 請求先マスター where 請求先no = 990501;" +
            "delete from 顧客請求先組合せマスター where 顧客id = 990501;" +
            "delete from 社員マスター where 社員id = 990501;" +
            "delete from 売上項目マスター where 売上項目id = 990501";

        /// <summary>
        /// 顧客 990501(T990501)・請求先 990501(締日0、1か月後回収、外税・明細ごと、御中)・営業 990501・明細区分 990501 を登録し、
        /// 画面を開く(Load で一覧を取得)。開くときの MessageBox は無いこと
        /// </summary>
        private static SalesInputForm Open()
        {
            FormTestSupport.UseProgramSettings();
            // Cleanup runs before the inserts, so rows left by an aborted earlier run do not cause
            // duplicate-key failures.
            FormTestSupport.Sql(Cleanup,
                "insert into 顧客マスター (顧客id, 得意先コード, 会社名) values (990501, 'T990501', '(株)売上商事')",
                "insert into 請求先マスター (請求先no, 請求先名, 郵便番号, 住所1, 住所2, 締日1, 回収予定月数, 回収予定日数, 端数処理, 課税方法, 税率, 敬称)" +
                " values (990501, '売上商事 本社', '100-0001', '東京都千代田区1-1', '売上ビル5F', '0', 1, 0, 0, 1, '1', 2)",
                "insert into 顧客請求先組合せマスター (顧客id, 請求先no) values (990501, 990501)",
                "insert into 社員マスター (社員id, 氏名) values (990501, '営業 花子')",
                "insert into 売上項目マスター (売上項目id, 工程no, 工程名, 工程詳細no, 工程詳細名) values (990501, 1, '加工', 1, '切削')");
            return OpenSalesInput();
        }

        /// <summary>
        /// 終了確認なしで閉じ、テストのデータを削除する
        /// </summary>
        private static void Close(SalesInputForm form)
        {
            // Cleanup runs even if closing the form fails.
            try
            {
                CloseSalesInput(form);
            }
            finally
            {
                FormTestSupport.Sql(Cleanup);
            }
        }

        /// <summary>
        /// 顧客 T990501 と営業 990501 を選び、明細(品名 name、数量1、単価1000)を count 行と値引100を入れる
        /// </summary>
        private static void Fill(SalesInputForm form, int count, Func<int, string> name)
        {
            // ItemSelect takes the item id: the customer code for the customer list and the
            // employee id for the salesperson list.
            Get<CustomComboBox>(form, "cmb_CustomerName").ItemSelect("T990501");
            Get<CustomComboBox>(form, "cmb_Sales").ItemSelect("990501");
            for (int i = 0; i < count; i++)
            {
                // Each line is 1 unit at 1000, or 1100 with tax, with unit 2, which the unit list
                // shows as 個.
                AddSalesLine(form, new SalesInputData { MoreContent = "990501", ModelName = name(i), Quantity = 1, Unit = 2, UnitPrice = 1000, UnitPriceTax = 1100 });
            }
            Get<TextBox>(form, "tbx_Discount").Text = "100";
            // AddSalesLine does not recompute totals, so setUnitPrice is called after the lines
            // and discount are in place.
            Call(form, "setUnitPrice");
        }

        /// <summary>
        /// 納品書の出力先(exe のフォルダの nas\年度\年月\伝票番号_請求先名_伝票日付_登録状態_送付状態.xls)
        /// </summary>
        private static string InvoicePath(string slipNum, string sendType)
        {
            DateTime today = DateTime.Today;
            // The year folder comes from getTargetDateYear, so it may differ from the calendar
            // year; the billing name matches the row inserted by Open.
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "nas", CommonProcessLib.CommonConstantClass.getTargetDateYear(today).ToString(),
                today.ToString("yyyyMM"), string.Format("{0}_売上商事 本社_{1:yyyyMMdd}_{2}_◯.xls", slipNum, today, sendType));
        }

        private static string Cell(ISheet sheet, int row, int col)
        {
            // Row and column are 1-based here and converted to NPOI's 0-based indexes; a missing
            // row or cell gives null.
            ICell cell = sheet.GetRow(row - 1)?.GetCell(col - 1);
            return cell == null ? null : cell.ToString();
        }

        #endregion

        /// <summary>
        /// 開くと顧客(空欄の後)、営業担当(空欄の後)、課税方法、税区分(空欄の後)、単位(空欄の後)、明細区分の一覧が入り、
        /// 伝票日付は本日、消費税はその日のもの
        /// </summary>
        [Fact]
        public void 開く_一覧と本日と消費税が入る()
        {
            SalesInputForm form = Open();
            try
            {
                List<CustomComboBoxItemType> customers = Get<CustomComboBox>(form, "cmb_CustomerName").Items.Cast<CustomComboBoxItemType>().ToList();
                // The first customer entry is the blank item, with id and code "0".
                Assert.Equal(new[] { "0", "", "0" }, new[] { customers[0].Id, customers[0].Name, customers[0]._Code });
                Assert.Contains(customers, c => c.Id == "T990501" && c.Name == "(株)売上商事" && c._Code == "990501");
                List<CustomComboBoxItemType> sales = Get<CustomComboBox>(form, "cmb_Sales").Items.Cast<CustomComboBoxItemType>().ToList();
                Assert.Equal("0", sales[0].Id);
                Assert.Contains(sales, s => s.Id == "990501" && s.Name == "営業 花子");
                Assert.Equal(new[] { "1", "2", "3" }, Get<CustomComboBox>(form, "cmb_TaxationMethod").Items.Cast<CustomComboBoxItemType>().Select(i => i.Id).OrderBy(i => i));
                Assert.Equal(new[] { "0", "1", "2", "3" }, Get<CustomComboBox>(form, "cmb_TaxCategory").Items.Cast<CustomComboBoxItemType>().Select(i => i.Id).OrderBy(i => i));
                // Unit values sort as 0, 1, 2, with 0 showing an empty name.
                DataTable units = (DataTable)Get<DataGridViewComboBoxColumn>(form, "clm_Unit").DataSource;
                Assert.Equal(new[] { "0:", "1:式", "2:個" }, units.Rows.Cast<DataRow>().Select(r => r["Value"] + ":" + r["Display"]).OrderBy(s => s));
                DataTable details = (DataTable)Get<DataGridViewComboBoxColumn>(form, "clm_Detail").DataSource;
                Assert.Contains(details.Rows.Cast<DataRow>(), r => (int)r["Value"] == 990501 && (string)r["Display"] == "切削");
                Assert.Equal("加工", Get<DataRowCollection>(form, "_DetailDatas").Find(990501)["工程名"]);
                Assert.Equal(DateTime.Today, Get<CustomDateTimePicker>(form, "dtp_DocumentDate").Value);
                // The tax factor for today is compared to six decimal places.
                Assert.Equal(1.1, Get<ConsumptionTaxTableData>(form, "_consumptionTaxTableData").消費税, 6);
            }
            finally
            {
                Close(form);
            }
        }

        /// <summary>
        /// グリッドで新規行に明細区分・品名・数量・単位・単価を入れると明細データになり、明細メニューの
        /// コピー・貼り付けで同じ明細が現在行に挿入され(別の明細データ)、行の削除で明細データからも除かれる
        /// </summary>
        [Fact]
        public void 明細_入力とコピー貼り付けと行削除()
        {
            SalesInputForm form = Open();
            try
            {
                DataGridView grid = Get<DataGridView>(form, "grid");
                List<SalesInputData> lines = Get<List<SalesInputData>>(form, "_SalesListDatas");
                Get<CustomComboBox>(form, "cmb_CustomerName").ItemSelect("T990501");
                Action<int, string, Action<Control>> type = (row, column, input) =>
                {
                    // Each cell edit goes through the grid's edit control, as typing would, so the
                    // form's edit events build the line data.
                    grid.CurrentCell = grid.Rows[row].Cells[column];
                    grid.BeginEdit(false);
                    input(grid.EditingControl);
                    grid.EndEdit();
                    // DoEvents lets messages queued by the edit run before the next cell is set.
                    Application.DoEvents();
                };
                Assert.Empty(FormTestSupport.Run(() =>
                {
                    type(0, "clm_Detail", c => ((ComboBox)c).SelectedValue = 990501);
                    type(0, "clm_ModelName", c => c.Text = "部品A");
                    type(0, "clm_Quantity", c => c.Text = "3");
                    type(0, "clm_Unit", c => ((ComboBox)c).SelectedValue = 2);
                    type(0, "clm_UnitPrice", c => c.Text = "1000");
                    type(1, "clm_ModelName", c => c.Text = "部品B");
                    type(1, "clm_Quantity", c => c.Text = "2");
                    type(1, "clm_UnitPrice", c => c.Text = "500");
                }));
                // Row 1's unit was never chosen; only row 0 is checked field by field.
                Assert.Equal(new object[] { "990501", "切削", "部品A", 3, 2, 1000.0 },
                    new object[] { lines[0].MoreContent, lines[0].ProcessMoreName, lines[0].ModelName, lines[0].Quantity, lines[0].Unit, lines[0].UnitPrice });
                Assert.Equal("個", grid.Rows[0].Cells["clm_Unit"].FormattedValue);
                Assert.Equal(@"\ 4,400", Get<TextBox>(form, "tbx_TotalAmount").Text);

                ToolStripItemCollection menu = Get<ContextMenuStrip>(form, "cms_gridMenu").Items;
                grid.CurrentCell = grid.Rows[0].Cells["clm_ModelName"];
                Assert.Empty(FormTestSupport.Run(() => menu["tsm_Copy"].PerformClick()));
                grid.CurrentCell = grid.Rows[1].Cells["clm_ModelName"];
                Assert.Empty(FormTestSupport.Run(() => menu["tsm_Paste"].PerformClick()));

                // Pasting at row 1 inserts a copy of 部品A before 部品B instead of overwriting it.
                Assert.Equal(new[] { "部品A", "部品A", "部品B" }, lines.Select(l => l.ModelName));
                Assert.Equal(new[] { "部品A", "部品A", "部品B" }, Enumerable.Range(0, 3).Select(i => grid.Rows[i].Cells["clm_ModelName"].Value));
                // The pasted line is a separate object, so editing one row does not change the
                // other.
                Assert.NotSame(lines[0], lines[1]);
                // The extra 3000 raises the pretax sum to 7000, giving 7700 with tax.
                Assert.Equal(@"\ 7,700", Get<TextBox>(form, "tbx_TotalAmount").Text);

                grid.CurrentCell = grid.Rows[0].Cells["clm_ModelName"];
                grid.Rows[0].Selected = true;
                // OnKeyDown is protected, so the Delete key is sent through Call with the row
                // selected.
                Assert.Empty(FormTestSupport.Run(() => Call(grid, "OnKeyDown", new KeyEventArgs(Keys.Delete))));

                Assert.Equal(new[] { "部品A", "部品B" }, lines.Select(l => l.ModelName));
                // Three grid rows remain: the two lines and the empty new row.
                Assert.Equal(3, grid.Rows.Count);
                // The removed line is kept in _DeleteSalesListDatas.
                Assert.Single(Get<List<SalesInputData>>(form, "_DeleteSalesListDatas"));
                // Removing one 3000 line brings the total back to 4400.
                Assert.Equal(@"\ 4,400", Get<TextBox>(form, "tbx_TotalAmount").Text);
            }
            finally
            {
                Close(form);
            }
        }

        /// <summary>
        /// 顧客を選ばずに登録すると「顧客 が選択されていません」で、画面は開いたまま
        /// </summary>
        [Fact]
        public void 登録_顧客未選択はメッセージ()
        {
            SalesInputForm form = Open();
            try
            {
                List<string> messages = FormTestSupport.Run(() => Get<Button>(form, "btn_Entry").PerformClick());

                Assert.Equal(new[] { "顧客 が選択されていません" }, messages);
                // The form stays open after the message.
                Assert.True(form.Visible);
            }
            finally
            {
                Close(form);
            }
        }

        /// <summary>
        /// 登録すると新しい伝票番号で売上管理テーブルに1行、売上明細テーブルに明細ごとに1行を書き、
        /// 納品書(送付先、日付、明細、値引、合計)を出力して画面を閉じる
        /// </summary>
        [Fact]
        public void 登録_伝票と明細を保存し納品書を出力して閉じる()
        {
            SalesInputForm form = Open();
            string path = null;
            try
            {
                // The logged-in employee is set so the slip's 入力者 column is filled.
                LoginUserData.StaffData = new StaffData { 社員ID = 990501, 氏名 = "営業 花子" };
                Fill(form, 2, i => "部品" + (i + 1));
                Get<RadioButton>(form, "rbt_Dummy").Checked = true;
                // Estimate numbers on separate lines are stored comma-separated, without the empty
                // last line.
                Get<TextBox>(form, "tbx_EstimateNum").Text = "E1\r\nE2\r\n";

                Assert.Empty(FormTestSupport.Run(() => Get<Button>(form, "btn_Entry").PerformClick()));

                // Registration closes and disposes the form itself; _SlipNum can still be read
                // from the disposed object.
                Assert.True(form.IsDisposed);
                int slipNum = Get<int>(form, "_SlipNum");
                DBAccess db = new DBAccess(CommonClassLib.Globals.InitParam);
                db.Connect();
                try
                {
                    DataRow slip = db.Select売上管理テーブルFor伝票番号(slipNum).Cast<DataRow>().Single();
                    // 入金予定日 is one month after today, matching the billing master's one month and
                    // zero days inserted by Open.
                    Assert.Equal(new object[] { 990501, 990501, DateTime.Today, DateTime.Today, DateTime.Today.AddMonths(1), "1", 0, 0, 990501, 990501, "E1,E2", 1, 100, 0, 0, 1 },
                        new[] { "顧客ID", "営業担当者", "伝票日付", "請求日", "入金予定日", "税区分", "伝票発行状態", "入金状態", "入力者", "請求先no", "見積番号", "課税方法", "合計から値引", "通貨フラグ", "登録状態", "送付状態" }.Select(c => slip[c]));
                    DataRow[] details = db.Select売上明細テーブルFor伝票番号(slipNum).Cast<DataRow>().OrderBy(r => (int)r["詳細番号"]).ToArray();
                    Assert.Equal(new[] { "1:部品1", "2:部品2" }, details.Select(r => r["詳細番号"] + ":" + r["品名"]));
                    Assert.Equal(new object[] { "990501", 1, 2, 1000m, 1100m }, new[] { "詳細内容", "数量", "単位", "単価", "税込み単価" }.Select(c => details[0][c]));
                }
                finally
                {
                    db.Disconnect();
                }

                path = InvoicePath(slipNum.ToString(), "お客様登録");
                ISheet sheet = ReadBook(path).GetSheet("1");
                Assert.Equal(new[] { "100-0001", "東京都千代田区1-1", "売上ビル5F", "売上商事 本社 御中" }, new[] { 2, 3, 4, 5 }.Select(r => Cell(sheet, r, 4)));
                Assert.Equal(new[] { DateTime.Today.ToString("yyyy/MM/dd"), "T990501", "営業 花子", slipNum.ToString() }, new[] { 36, 44, 53, 61 }.Select(c => Cell(sheet, 5, c)));
                Assert.Equal(new[] { "部品1", "1", "個", "￥1，000", "部品2" }, new[] { Cell(sheet, 16, 4), Cell(sheet, 16, 33), Cell(sheet, 16, 37), Cell(sheet, 16, 50), Cell(sheet, 17, 4) });
                Assert.Equal(new[] { "出精値引き", "-￥100" }, new[] { Cell(sheet, 33, 4), Cell(sheet, 33, 50) });
                // Two lines of 1000 make 2000, tax is 200, and 2000 + 200 − 100 discount = 2100.
                Assert.Equal(new[] { @"\ 2，000", @"\ 200", @"\ 2，100" }, new[] { Cell(sheet, 34, 33), Cell(sheet, 34, 46), Cell(sheet, 34, 59) });
            }
            finally
            {
                Close(form);
                if (path != null)
                {
                    File.Delete(path);
                }
            }
        }

        /// <summary>
        /// 納品書の改ページ: 1枚目(18行)と2枚目(24行)を埋める42行に値引があると、値引行(各ページの最終明細行)に
        /// 明細を上書きせず、3枚目を作って値引と合計を出力する
        /// </summary>
        [Fact]
        public void 納品書_明細で埋まったページの後に値引と合計のページを作る()
        {
            SalesInputForm form = Open();
            // The path is worked out before the call so finally can delete the file even if an
            // assertion fails.
            string path = InvoicePath("P990501", "原価登録");
            try
            {
                Fill(form, 42, i => "L" + (i + 1));
                Get<TextBox>(form, "tbx_SlipNum").Text = "P990501";
                // The slip number and billing data are set directly, so printingInvoice runs
                // without registering anything in the database.
                Set(form, "_billingMasterData", new BillingMasterData { PostCode = "100-0001", Address1 = "東京都" });

                Assert.Empty(FormTestSupport.Run(() => Call(form, "printingInvoice")));

                HSSFWorkbook book = ReadBook(path);
                Assert.Equal(new[] { "1", "2", "3" }, Enumerable.Range(0, book.NumberOfSheets).Select(i => book.GetSheetName(i)));
                // Sheet 1 holds lines on rows 16 to 33, which is 18 lines.
                Assert.Equal(new[] { "L1", "L18" }, new[] { Cell(book.GetSheet("1"), 16, 4), Cell(book.GetSheet("1"), 33, 4) });
                // Sheet 2 holds lines on rows 2 to 25, which is 24 lines, so all 42 lines are used
                // up by the end of sheet 2.
                Assert.Equal(new[] { "L19", "L42" }, new[] { Cell(book.GetSheet("2"), 2, 4), Cell(book.GetSheet("2"), 25, 4) });
                // Sheet 3 has no lines, the discount on row 25 and the total on row 26: 42×1000 =
                // 42000, plus 4200 tax, minus 100 gives 46100.
                Assert.Equal(new[] { null, "出精値引き", @"\ 46，100" }, new[] { Cell(book.GetSheet("3"), 2, 4), Cell(book.GetSheet("3"), 25, 4), Cell(book.GetSheet("3"), 26, 59) });
            }
            finally
            {
                Close(form);
                File.Delete(path);
            }
        }

        /// <summary>
        /// 閉じるときに終了を確認し、「いいえ」は開いたまま、「はい」で閉じる
        /// </summary>
        [Fact]
        public void 閉じる_終了を確認する()
        {
            SalesInputForm form = Open();
            try
            {
                // Answering No to the exit question keeps the form open.
                Assert.Equal(new[] { "売上入力画面を終了しますか？" }, FormTestSupport.Run(() => form.Close(), answer: DialogResult.No));
                Assert.True(form.Visible);

                Assert.Equal(new[] { "売上入力画面を終了しますか？" }, FormTestSupport.Run(() => form.Close(), answer: DialogResult.Yes));
                Assert.True(form.IsDisposed);
            }
            finally
            {
                // The form is already disposed by then, so this only removes the test rows.
                Close(form);
            }
        }
    }
}
