/*
 * Exercises SalesInputForm against a database by seeding master, estimate and instruction rows
 * with fixed 9904xx ids, driving the form's controls and private methods, and checking the
 * resulting control values and captured messages. Controls, fields and methods are reached by name
 * through Get, Set and Call, so renaming any of them on the form is not caught at compile time.
 * Each database test pairs Insert見積 with Cleanup見積 in a finally block. The class sits in the
 * FormTestSupport.Globals collection, so xUnit never runs it in parallel with other classes in
 * that collection.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using CommonControlsLib.Controls;
using DatType.MasterCustomerReg;
using DatType.SalesInput;
using Xunit;
using static SalesInput.Tests.FormTestSupport;

namespace SalesInput.Tests
{
    /// <summary>
    /// 売上入力の見積番号・指示書番号の読込と、顧客・請求日・入金予定日・合計の規則のテスト。
    /// 表示が必要です(xvfb-run -a)。
    /// </summary>
    [Collection(FormTestSupport.Globals)]
    public class SalesInputRulesTests
    {
        #region 共通

        /// <summary>
        /// Reads the given columns of one grid row as strings; Convert.ToString turns a null cell
        /// into an empty string, so empty cells compare equal to "".
        /// </summary>
        private static string[] GridRow(SalesInputForm form, int row, params string[] columns)
        {
            DataGridView grid = Get<DataGridView>(form, "grid");
            return columns.Select(c => Convert.ToString(grid.Rows[row].Cells[c].Value)).ToArray();
        }

        /// <summary>
        /// Deletes every row the tests insert, by fixed ids and by the E9904 and S9904 prefixes. It
        /// also covers billing nos 990400 and 990402, which some tests insert themselves, so those
        /// rows are removed by the same finally block.
        /// </summary>
        private const string Cleanup見積 =
            "delete from 顧客マスター where 顧客id = 990401;" +
            "delete from 請求先マスター where 請求先no in (990400, 990401, 990402);" +
            "delete from 顧客請求先組合せマスター where 顧客id = 990401;" +
            "delete from 社員マスター where 社員id = 990401;" +
            "delete from 売上項目マスター where 売上項目id = 990401;" +
            "delete from 見積管理テーブル where 見積番号 like 'E9904%';" +
            "delete from 見積明細テーブル where 見積番号 like 'E9904%';" +
            "delete from 業務マスター where 指示書no like 'S9904%'";

        /// <summary>
        /// 見積 E990401(2行)、E990402(1行)は顧客 990401・請求先 990401(締日20、1か月後の10日回収、外税・明細ごと)・営業 990401。
        /// E990403 は顧客違い、E990404 は請求先違い、E990405 は請求先なし。指示書 S990401 は見積 E990401 に、
        /// S990402(売上連絡用メモに S990401 を含む)は E990402 に結び付く
        /// </summary>
        private static void Insert見積()
        {
            FormTestSupport.UseProgramSettings();
            // The cleanup statements run ahead of the inserts, so a run that stopped before its
            // finally block does not leave duplicate keys for the next run.
            FormTestSupport.Sql(Cleanup見積,
                "insert into 顧客マスター (顧客id, 得意先コード, 会社名) values (990401, 'T990401', '見積商事')",
                "insert into 請求先マスター (請求先no, 請求先名, 締日1, 回収予定月数, 回収予定日数, 端数処理, 課税方法, 税率, 敬称)" +
                " values (990401, '見積請求先', '20', 1, 10, 0, 1, '1', 1)",
                "insert into 顧客請求先組合せマスター (顧客id, 請求先no) values (990401, 990401)",
                "insert into 社員マスター (社員id, 氏名) values (990401, '営業 一郎')",
                "insert into 売上項目マスター (売上項目id, 工程no, 工程名, 工程詳細no, 工程詳細名) values (990401, 1, '印刷', 2, '製版')",
                "insert into 見積管理テーブル (見積番号, 顧客id, 請求先no, 営業担当者) values" +
                " ('E990401', 990401, 990401, 990401), ('E990402', 990401, 990401, 990401)," +
                " ('E990403', 990402, 990401, 990401), ('E990404', 990401, 990402, 990401), ('E990405', 990401, null, 990401)",
                "insert into 見積明細テーブル (見積番号, 品名, 数量, 単位, 単価, 詳細, 詳細名称) values" +
                " ('E990401', 'チラシ', 2, 1, 1000, 990401, 'A4'), ('E990401', '封筒', 3, 2, 20, 990401, null)," +
                " ('E990402', 'ポスター', 1, 1, 505, 990401, null)," +
                " ('E990403', '他社', 1, 1, 1, 990401, null), ('E990404', '他請求先', 1, 1, 1, 990401, null)," +
                " ('E990405', '請求先なし', 1, 1, 1, 990401, null)",
                "insert into 業務マスター (指示書no, 見積書no, 見積書1no, 担当者id, 売上連絡用メモ) values" +
                " ('S990401', 'E990401', 'Q990401', 990401, '急ぎ'), ('S990402', 'E990402', 'Q990402', 990401, 'S990401と同梱')");
        }

        #endregion

        #region 見積番号・指示書番号の読込

        /// <summary>
        /// 見積番号(改行区切り)の読込で、明細、顧客、請求先、営業担当、伝票日付からの請求日・入金予定日、
        /// 見積の請求先(顧客の最初の請求先 990400 ではない)の税区分、明細ごとの外税の合計が入る
        /// </summary>
        [Fact]
        public void 見積番号読込_明細と顧客請求先営業担当日付が入る()
        {
            // Adds a second billing (990400, tax rate '2') linked to the same customer. The
            // tax-category assertion below then shows that the estimate's billing 990401 wins over
            // the customer's other billing.
            Insert見積();
            FormTestSupport.Sql("insert into 請求先マスター (請求先no, 請求先名, 締日1, 回収予定月数, 回収予定日数, 端数処理, 課税方法, 税率, 敬称)" +
                " values (990400, '伝票ごと請求先', '20', 1, 10, 0, 1, '2', 1)", "insert into 顧客請求先組合せマスター values (990401, 990400)");
            SalesInputForm form = OpenSalesInput();
            try
            {
                // 25 January is after cutoff day 20, so the billing date moves to the next month's
                // 20th (2023-02-20). The payment date is one month later on day 10 (2023-03-10).
                Get<CustomDateTimePicker>(form, "dtp_DocumentDate").Value = new DateTime(2023, 1, 25);
                // The trailing newline leaves an empty last entry, which the load must ignore
                // rather than look up.
                Get<TextBox>(form, "tbx_EstimateNum").Text = "E990401\r\nE990402\r\n";

                // Run returns the messages raised while the action runs; an empty list means the
                // load finished without any error message.
                Assert.Empty(FormTestSupport.Run(() => Get<Button>(form, "btn_EstimateNum").PerformClick()));

                Assert.Equal("T990401", Get<TextBox>(form, "tbx_CustomerCode").Text);
                Assert.Equal("見積商事", Get<CustomComboBox>(form, "cmb_CustomerName").SelectedItem.Name);
                Assert.Equal("990401", Get<CustomComboBox>(form, "cmb_Billing").SelectedItem.Id);
                Assert.Equal("990401", Get<TextBox>(form, "txb_Billing").Text);
                Assert.Equal("営業 一郎", Get<CustomComboBox>(form, "cmb_Sales").SelectedItem.Name);
                Assert.Equal(new DateTime(2023, 2, 20), Get<CustomDateTimePicker>(form, "dtp_BillingDate").Value);
                Assert.Equal(new DateTime(2023, 3, 10), Get<CustomDateTimePicker>(form, "dtp_DatePayment").Value);
                Assert.Equal("1", Get<CustomComboBox>(form, "cmb_TaxCategory").SelectedItem.Id);

                // Three lines in total: two from E990401 and one from E990402, kept in that order.
                Assert.Equal(3, Get<List<SalesInputData>>(form, "_SalesListDatas").Count);
                // A line with a detail name shows it after the item name, separated by a comma;
                // the amount is 2 × 1000 = 2000.
                Assert.Equal(new[] { "チラシ,A4", "2", "1000", "2000" }, GridRow(form, 0, "clm_ModelName", "clm_Quantity", "clm_UnitPrice", "clm_Amount"));
                // With a null detail name, only the item name appears; the amount is 3 × 20 = 60.
                Assert.Equal(new[] { "封筒", "3", "20", "60" }, GridRow(form, 1, "clm_ModelName", "clm_Quantity", "clm_UnitPrice", "clm_Amount"));
                Assert.Equal(new[] { "ポスター", "1", "505", "505" }, GridRow(form, 2, "clm_ModelName", "clm_Quantity", "clm_UnitPrice", "clm_Amount"));
                //税は明細ごとに切捨て 200 + 6 + 50
                Assert.Equal(@"\ 2,565", Get<TextBox>(form, "tbx_TotalTax").Text);
                Assert.Equal(@"\ 256", Get<TextBox>(form, "txb_Amount_Hidde").Text);
                // The total is the subtotal plus the summed line taxes: 2565 + 256 = 2821.
                Assert.Equal(@"\ 2,821", Get<TextBox>(form, "tbx_TotalAmount").Text);
            }
            finally
            {
                // Closing the form comes before the cleanup, and both run even when an assertion
                // above has failed.
                CloseSalesInput(form);
                FormTestSupport.Sql(Cleanup見積);
            }
        }

        /// <summary>
        /// 指示書番号(2件)の読込で、業務マスターの見積書の明細(メモに書かれた指示書番号の明細も指示書番号付き)と顧客・請求先・営業担当・日付、
        /// 売上連絡用メモ、見積番号と見積書1no のすべてが入る
        /// </summary>
        [Fact]
        public void 指示書番号読込_指示書の見積の明細と顧客請求先が入る()
        {
            Insert見積();
            SalesInputForm form = OpenSalesInput();
            try
            {
                // 10 January is before cutoff day 20, so the billing date stays in the same month
                // (2023-01-20). The payment date becomes 2023-02-10.
                Get<CustomDateTimePicker>(form, "dtp_DocumentDate").Value = new DateTime(2023, 1, 10);
                // No trailing newline here, unlike the estimate test, so both input forms are
                // covered.
                Get<TextBox>(form, "lbx_InstructionsNumber").Text = "S990401\r\nS990402";

                Assert.Empty(FormTestSupport.Run(() => Get<Button>(form, "btn_InstructionsNumber").PerformClick()));

                Assert.Equal("T990401", Get<TextBox>(form, "tbx_CustomerCode").Text);
                Assert.Equal("990401", Get<TextBox>(form, "txb_Billing").Text);
                Assert.Equal("営業 一郎", Get<CustomComboBox>(form, "cmb_Sales").SelectedItem.Name);
                Assert.Equal(new DateTime(2023, 1, 20), Get<CustomDateTimePicker>(form, "dtp_BillingDate").Value);
                Assert.Equal(new DateTime(2023, 2, 10), Get<CustomDateTimePicker>(form, "dtp_DatePayment").Value);
                Assert.Contains("急ぎ", Get<TextBox>(form, "txb_ProcessMemo").Text);
                // Both 見積書no and 見積書1no of both instructions must appear. Blank lines are dropped
                // and the rest sorted, so only the set of numbers is checked, not its order.
                Assert.Equal(new[] { "E990401", "E990402", "Q990401", "Q990402" },
                    Get<TextBox>(form, "txb_CostQuoteNo").Lines.Where(l => l != "").OrderBy(l => l));
                Assert.Equal(3, Get<List<SalesInputData>>(form, "_SalesListDatas").Count);
                // Lines from E990401 carry the instruction number S990401 in their own column.
                Assert.Equal(new[] { "S990401", "チラシ,A4", "2000" }, GridRow(form, 0, "clm_InstructionsNumber", "clm_ModelName", "clm_Amount"));
                Assert.Equal(new[] { "S990401", "封筒", "60" }, GridRow(form, 1, "clm_InstructionsNumber", "clm_ModelName", "clm_Amount"));
                // The same three lines as in the estimate test give the same total of 2,821.
                Assert.Equal(@"\ 2,821", Get<TextBox>(form, "tbx_TotalAmount").Text);
            }
            finally
            {
                CloseSalesInput(form);
                FormTestSupport.Sql(Cleanup見積);
            }
        }

        /// <summary>
        /// 見積番号・指示書番号の読込のエラー: 空欄、10件超(末尾の改行は数えない)、該当なし、顧客違い、請求先違い。
        /// エラーの場合は明細を読込まない
        /// </summary>
        [Fact]
        public void 読込のエラー_空欄と10件超と該当なしと顧客請求先違い()
        {
            Insert見積();
            SalesInputForm form = OpenSalesInput();
            try
            {
                TextBox estimate = Get<TextBox>(form, "tbx_EstimateNum");
                TextBox instructions = Get<TextBox>(form, "lbx_InstructionsNumber");
                Button estimateButton = Get<Button>(form, "btn_EstimateNum");
                Button instructionsButton = Get<Button>(form, "btn_InstructionsNumber");
                // Ten entries X1 to X10 with no trailing newline, which sits exactly at the limit.
                string ten = string.Join("\r\n", Enumerable.Range(1, 10).Select(i => "X" + i));

                List<string> messages = FormTestSupport.Run(() =>
                {
                    estimate.Text = "";
                    estimateButton.PerformClick();
                    // An eleventh entry exceeds the limit of ten.
                    estimate.Text = ten + "\r\nX11";
                    estimateButton.PerformClick();
                    // A trailing newline after ten entries is not counted as an eleventh. This
                    // input passes the count check and fails only on lookup, giving the third
                    // message.
                    estimate.Text = ten + "\r\n";
                    estimateButton.PerformClick();
                    // E990403 belongs to customer 990402, while E990401 belongs to 990401.
                    estimate.Text = "E990401\r\nE990403";
                    estimateButton.PerformClick();
                    // E990404 uses billing 990402, while E990401 uses 990401.
                    estimate.Text = "E990401\r\nE990404";
                    estimateButton.PerformClick();

                    instructions.Text = "";
                    instructionsButton.PerformClick();
                    instructions.Text = ten + "\r\nX11";
                    instructionsButton.PerformClick();
                    // No instruction is seeded under S999999, so only the not-found message can
                    // result.
                    instructions.Text = "S999999";
                    instructionsButton.PerformClick();
                });

                // Each click must raise exactly one message, in this order. An extra or missing
                // message shifts every later entry and fails the comparison.
                Assert.Equal(new[]
                {
                    "見積番号を入力してください",
                    "見積番号が10件を超えています。",
                    "データが見つかりませんでした",
                    "顧客IDが一致しません",
                    "請求先NOが一致しません",
                    "指示書番号を入力してください",
                    "指示書番号が10件を超えています。",
                    "データが見つかりませんでした",
                }, messages);
                // Even the valid E990401 in the mismatched pairs is not loaded, so any single
                // failure rejects the whole input.
                Assert.Empty(Get<List<SalesInputData>>(form, "_SalesListDatas"));
                Assert.Equal(string.Empty, Get<TextBox>(form, "tbx_CustomerCode").Text);
            }
            finally
            {
                CloseSalesInput(form);
                FormTestSupport.Sql(Cleanup見積);
            }
        }

        /// <summary>
        /// 請求先のない見積の読込後、請求日・入金予定日の自動ボタンと日付の確定(空にした入金予定日も)は
        /// エラーにならず、読込んだ日付がないため変更として強調しない
        /// </summary>
        [Fact]
        public void 請求先なしの見積読込後_日付の自動と確定で強調しない()
        {
            Insert見積();
            SalesInputForm form = OpenSalesInput();
            try
            {
                CustomDateTimePicker billingDate = Get<CustomDateTimePicker>(form, "dtp_BillingDate");
                CustomDateTimePicker datePayment = Get<CustomDateTimePicker>(form, "dtp_DatePayment");
                // E990405 has a null billing no in the estimate table.
                Get<TextBox>(form, "tbx_EstimateNum").Text = "E990405";
                Assert.Empty(FormTestSupport.Run(() => Get<Button>(form, "btn_EstimateNum").PerformClick()));
                // After loading, the billing combo still selects 990401, the only billing linked
                // to the customer.
                Assert.Equal("990401", Get<CustomComboBox>(form, "cmb_Billing").SelectedItem.Id);

                Assert.Empty(FormTestSupport.Run(() =>
                {
                    // Both auto buttons and validation of each date picker must run without
                    // raising a message, even with no billing read from the estimate.
                    Get<Button>(form, "btn_CutoffDateAuto").PerformClick();
                    Get<Button>(form, "btn_DatePaymentAuto").PerformClick();
                    // Call invokes the picker's OnValidated by name, as if focus had left the
                    // control.
                    Call(billingDate, "OnValidated", EventArgs.Empty);
                    // Validation also runs with the payment date cleared to null.
                    datePayment.Value = null;
                    Call(datePayment, "OnValidated", EventArgs.Empty);
                }));
                // The billing date keeps the value set by the auto button.
                Assert.NotNull(billingDate.Value);
                // Black labels mean neither date is highlighted as changed.
                Assert.Equal(System.Drawing.Color.Black, Get<Label>(form, "lbl_BillingDate").ForeColor);
                Assert.Equal(System.Drawing.Color.Black, Get<Label>(form, "lbl_DatePayment").ForeColor);
            }
            finally
            {
                CloseSalesInput(form);
                FormTestSupport.Sql(Cleanup見積);
            }
        }

        #endregion

        #region 顧客コード・請求日・入金予定日

        /// <summary>
        /// 顧客コードを入力すると顧客、請求先(空欄と顧客の請求先)、請求先の締日・回収条件からの日付、税区分・課税方法が入り、
        /// 入力した請求先NOの請求先が選ばれ(顧客コードと同じ請求先NOではなく)、該当しないコードでは顧客・請求先・日付が空になる
        /// </summary>
        [Fact]
        public void 顧客コード入力_請求先と日付と税が入り該当なしは空になる()
        {
            Insert見積();
            // The customer code is set to '990402', the same digits as the new billing no 990402.
            // This lets the test show that the code does not select a billing by equal number.
            // Billing 990401 gets tax rate '2' so the tax category can be traced to it.
            FormTestSupport.Sql("update 請求先マスター set 税率 = '2' where 請求先no = 990401", "update 顧客マスター set 得意先コード = '990402' where 顧客id = 990401",
                "insert into 請求先マスター (請求先no, 請求先名, 締日1, 回収予定月数, 回収予定日数, 端数処理, 課税方法, 税率, 敬称)" +
                " values (990402, '第二請求先', '20', 1, 10, 0, 1, '2', 1)", "insert into 顧客請求先組合せマスター values (990401, 990402)");
            SalesInputForm form = OpenSalesInput();
            try
            {
                TextBox code = Get<TextBox>(form, "tbx_CustomerCode");
                CustomComboBox billing = Get<CustomComboBox>(form, "cmb_Billing");
                CustomDateTimePicker billingDate = Get<CustomDateTimePicker>(form, "dtp_BillingDate");
                CustomDateTimePicker datePayment = Get<CustomDateTimePicker>(form, "dtp_DatePayment");
                // Triggers the code box's validating handler with a fresh CancelEventArgs, as the
                // form does when focus leaves the box.
                Action validate = () => Call(code, "OnValidating", new CancelEventArgs());
                Get<CustomDateTimePicker>(form, "dtp_DocumentDate").Value = new DateTime(2023, 1, 10);

                code.Text = "990402";
                Assert.Empty(FormTestSupport.Run(validate));
                Assert.Equal("見積商事", Get<CustomComboBox>(form, "cmb_CustomerName").SelectedItem.Name);
                // The list starts with the blank entry "0", followed by the customer's two billing
                // nos.
                Assert.Equal(new[] { "0", "990401", "990402" }, billing.Items.Cast<CustomComboBoxItemType>().Select(i => i.Id));
                Assert.Equal("990401", billing.SelectedItem.Id);
                Assert.Equal("990401", Get<TextBox>(form, "txb_Billing").Text);
                Assert.Equal(new DateTime(2023, 1, 20), billingDate.Value);
                Assert.Equal(new DateTime(2023, 2, 10), datePayment.Value);
                // The tax category comes from the selected billing's tax rate, updated to '2'
                // above.
                Assert.Equal("2", Get<CustomComboBox>(form, "cmb_TaxCategory").SelectedItem.Id);
                Assert.Equal("1", Get<CustomComboBox>(form, "cmb_TaxationMethod").SelectedItem.Id);

                // Validating the billing-no box while it holds 990401 must keep that selection.
                Assert.Empty(FormTestSupport.Run(() => Call(Get<TextBox>(form, "txb_Billing"), "OnValidating", new CancelEventArgs())));
                Assert.Equal("990401", billing.SelectedItem.Id);

                // A code that matches no customer must clear the customer, the billing (back to
                // "0"), both dates and the stored customer data.
                code.Text = "T999999";
                Assert.Empty(FormTestSupport.Run(validate));
                Assert.Equal("", Get<CustomComboBox>(form, "cmb_CustomerName").SelectedItem.Name);
                Assert.Equal("0", billing.SelectedItem.Id);
                Assert.Equal("", Get<TextBox>(form, "txb_Billing").Text);
                Assert.Null(billingDate.Value);
                Assert.Null(datePayment.Value);
                Assert.Null(Get<MasterCustomerRegData>(form, "_MasterCustomerRegData"));
            }
            finally
            {
                CloseSalesInput(form);
                FormTestSupport.Sql(Cleanup見積);
            }
        }

        /// <summary>
        /// 請求日(setBillingDate): 締日0は伝票日付、締日1以前(締日1の当日を含む)は当月の締日1(月に無い日は末日。checkCutoffDate の規則で、
        /// 入金予定日の回収日も同じ)、締日1後で締日2なしは翌月の締日1、締日2前は当月の締日2、締日2以後(当日を含む)は翌月の早い方の締日
        /// (締日1が大きい・小さいの両方)。締日1なしはメッセージで請求日を変えない
        /// </summary>
        [Theory]
        [InlineData("2013-01-25", 0, null, "2013-01-25")]
        [InlineData("2013-01-20", 20, null, "2013-01-20")]
        [InlineData("2013-02-10", 99, null, "2013-02-28")]
        [InlineData("2013-01-25", 20, null, "2013-02-20")]
        [InlineData("2013-01-15", 10, 25, "2013-01-25")]
        [InlineData("2013-01-25", 20, 10, "2013-02-10")]
        [InlineData("2013-01-25", 10, 25, "2013-02-10")]
        [InlineData("2013-01-25", null, null, null)]
        public void 請求日_伝票日付と締日から(string documentDate, int? cutoff1, int? cutoff2, string expected)
        {
            // The form is built directly and disposed by using, without opening it, so the private
            // date methods can be called in isolation.
            FormTestSupport.UseProgramSettings();
            using (SalesInputForm form = new SalesInputForm())
            {
                Get<CustomDateTimePicker>(form, "dtp_DocumentDate").Value = DateTime.Parse(documentDate);
                // Only the cutoffs are set. For example, 2013-01-25 with cutoffs 20 and 10 is past
                // both, so the result is the earlier cutoff in the next month: 2013-02-10. With
                // cutoff 99 on 2013-02-10, the date is before the cutoff but February has no 99th,
                // so the result is 2013-02-28.
                MasterCustomerRegData data = new MasterCustomerRegData { CutoffDate1 = cutoff1, CutoffDate2 = cutoff2 };
                object result = null;

                // The method's return value is captured alongside the messages, so both the result
                // and the picker value can be checked.
                List<string> messages = FormTestSupport.Run(() => result = Call(form, "setBillingDate", data));

                DateTime? date = expected == null ? (DateTime?)null : DateTime.Parse(expected);
                Assert.Equal(date, result);
                Assert.Equal(date, Get<CustomDateTimePicker>(form, "dtp_BillingDate").Value);
                // Only a missing cutoff 1 raises a message, and it also leaves the result null.
                Assert.Equal(expected == null ? new[] { "締日1が設定されていません" } : new string[0], messages);
            }
        }

        /// <summary>
        /// 入金予定日(setDatePayment): 請求日の回収月数後(月に無い日は末日)。回収日0はその日、回収日があれば
        /// その月の回収日(回収月数0で回収日を過ぎていれば翌月。当日はその日)。月に無い回収日が末日になるのは
        /// 請求日と同じ checkCutoffDate の規則で、請求日のテストで確かめる
        /// </summary>
        [Theory]
        [InlineData("2013-01-31", 1, 0, "2013-02-28")]
        [InlineData("2013-01-20", 1, 10, "2013-02-10")]
        [InlineData("2013-01-25", 0, 25, "2013-01-25")]
        [InlineData("2013-01-20", 0, 10, "2013-02-10")]
        public void 入金予定日_請求日と回収条件から(string billingDate, int months, int day, string expected)
        {
            FormTestSupport.UseProgramSettings();
            using (SalesInputForm form = new SalesInputForm())
            {
                Get<CustomDateTimePicker>(form, "dtp_DocumentDate").Value = DateTime.Parse(billingDate);
                // The document date and billing date are set to the same day, so the result
                // depends only on the billing date and the recovery terms.
                Get<CustomDateTimePicker>(form, "dtp_BillingDate").Value = DateTime.Parse(billingDate);
                // For example, 2013-01-20 with 0 months and day 10: the 10th has already passed in
                // January, so the result is 2013-02-10. With 2013-01-25 and day 25, the same day
                // is kept.
                MasterCustomerRegData data = new MasterCustomerRegData { DateRecoveryMonths = months, DateRecoveryDay = day };

                object result = Call(form, "setDatePayment", data);

                Assert.Equal(DateTime.Parse(expected), result);
                Assert.Equal(DateTime.Parse(expected), Get<CustomDateTimePicker>(form, "dtp_DatePayment").Value);
            }
        }

        #endregion

        #region 合計

        /// <summary>
        /// 合計(setUnitPrice)の課税方法/税区分ごとの計算(顧客の選択前で端数切捨て、税率10%、明細 105円×1 を2行(金額はどれも105)、値引30):
        /// 外税・明細ごとは明細ごとに税、外税・伝票ごとは合計に税、内税(課税方法2)は外税・明細ごとと同じ、
        /// 外税・内税と免税は単価を税込みとして合計欄は「-」
        /// </summary>
        [Theory]
        [InlineData("1", "1", @"\ 210", @"\ 20", @"\ 200")]
        [InlineData("1", "2", @"\ 210", @"\ 21", @"\ 201")]
        [InlineData("2", "1", @"\ 210", @"\ 20", @"\ 200")]
        [InlineData("1", "3", "-", @"\ 18", "-")]
        [InlineData("3", "0", "-", @"\ 18", "-")]
        public void 合計_課税方法と税区分ごと(string taxationMethod, string taxCategory, string totalTax, string tax, string totalAmount)
        {
            SalesInputForm form = OpenSalesInput();
            try
            {
                // ItemSelect picks by id, so the row values are the taxation-method and
                // tax-category ids.
                Get<CustomComboBox>(form, "cmb_TaxationMethod").ItemSelect(taxationMethod);
                Get<CustomComboBox>(form, "cmb_TaxCategory").ItemSelect(taxCategory);
                // The discount of 30 is subtracted after tax. With method 1 and category 1, each
                // 105 line is taxed 10 (10.5 truncated), giving 210 + 20 − 30 = 200.
                Get<TextBox>(form, "tbx_Discount").Text = "30";
                for (int i = 0; i < 2; i++)
                {
                    // UnitPrice and UnitPriceTax are both 105, so the amount does not depend on
                    // which one a tax mode reads.
                    AddSalesLine(form, new SalesInputData { ModelName = "明細" + i, Quantity = 1, UnitPrice = 105, UnitPriceTax = 105 });
                }

                // With category 2, tax is taken once on 210, giving 21, and the total is 210 + 21
                // − 30 = 201.
                Assert.Empty(FormTestSupport.Run(() => Call(form, "setUnitPrice")));

                // The second line's amount stays 105 in every mode, so tax-included modes do not
                // change line amounts.
                Assert.Equal("105", GridRow(form, 1, "clm_Amount")[0]);
                Assert.Equal(totalTax, Get<TextBox>(form, "tbx_TotalTax").Text);
                Assert.Equal(tax, Get<TextBox>(form, "txb_Amount_Hidde").Text);
                Assert.Equal(totalAmount, Get<TextBox>(form, "tbx_TotalAmount").Text);
            }
            finally
            {
                CloseSalesInput(form);
            }
        }

        /// <summary>
        /// 為替レートは入力した単価に掛ける: 押し直しても重ねて掛けず、換算後に入力し直した単価はその単価から換算する
        /// </summary>
        [Fact]
        public void 合計_為替レートの押し直しと単価の入力し直し()
        {
            SalesInputForm form = OpenSalesInput();
            try
            {
                DataGridView grid = Get<DataGridView>(form, "grid");
                Get<CustomComboBox>(form, "cmb_TaxationMethod").ItemSelect("1");
                Get<CustomComboBox>(form, "cmb_TaxCategory").ItemSelect("1");
                SalesInputData line = new SalesInputData { ModelName = "輸入品", Quantity = 1, UnitPrice = 10, UnitPriceTax = 11 };
                AddSalesLine(form, line);
                // A rate of 100 turns the entered price of 10 into 1000.
                Get<TextBox>(form, "tbx_Rate").Text = "100";
                Button rate = Get<Button>(form, "btn_Rate");

                Assert.Empty(FormTestSupport.Run(() =>
                {
                    // Clicking twice must give 1000, not 100000, because the rate is applied to
                    // the entered price kept in UnitPriceDol.
                    rate.PerformClick();
                    rate.PerformClick();
                }));
                Assert.Equal(new double?[] { 1000, 10 }, new[] { line.UnitPrice, line.UnitPriceDol });

                Assert.Empty(FormTestSupport.Run(() =>
                {
                    // Editing the cell through the grid's editing control goes through the same
                    // path as typing a new price.
                    grid.CurrentCell = grid.Rows[0].Cells["clm_UnitPrice"];
                    grid.BeginEdit(false);
                    grid.EditingControl.Text = "20";
                    grid.EndEdit();
                    rate.PerformClick();
                }));
                Assert.Equal(new double?[] { 2000, 20 }, new[] { line.UnitPrice, line.UnitPriceDol });
                // The converted price of 2000 plus 10% tax under method 1, category 1 gives 2,200.
                Assert.Equal(@"\ 2,200", Get<TextBox>(form, "tbx_TotalAmount").Text);
            }
            finally
            {
                CloseSalesInput(form);
            }
        }

        /// <summary>
        /// 請求先の端数処理が読めなかった(空の)ときも、単価を税込みとする合計(課税方法3)は顧客なしと同じく計算する
        /// </summary>
        [Fact]
        public void 合計_端数処理のない請求先で税込単価()
        {
            SalesInputForm form = OpenSalesInput();
            try
            {
                Get<CustomComboBox>(form, "cmb_TaxationMethod").ItemSelect("3");
                Get<CustomComboBox>(form, "cmb_TaxCategory").ItemSelect("0");
                // The customer data has no rounding value set, which matches a billing whose 端数処理
                // could not be read.
                Set(form, "_MasterCustomerRegData", new MasterCustomerRegData { CutoffDate1 = 20, DateRecoveryMonths = 1, DateRecoveryDay = 10 });
                // A billing date is set as well, so the calculation runs with both customer data
                // and a date present.
                Get<CustomDateTimePicker>(form, "dtp_BillingDate").Value = DateTime.Today;
                AddSalesLine(form, new SalesInputData { ModelName = "明細", Quantity = 1, UnitPrice = 105, UnitPriceTax = 105 });

                Assert.Empty(FormTestSupport.Run(() => Call(form, "setUnitPrice")));

                Assert.Equal("105", GridRow(form, 0, "clm_Amount")[0]);
                // The tax of 9 is the same as with no customer selected, so a missing rounding
                // value does not change the tax-included calculation.
                Assert.Equal(@"\ 9", Get<TextBox>(form, "txb_Amount_Hidde").Text);
            }
            finally
            {
                CloseSalesInput(form);
            }
        }

        #endregion
    }
}
