/*
 * Compares scheduled payments with actual payments per billing customer over a date range and
 * writes the result into a copy of an Excel template. On load the form fills the customer combo
 * box from the database with an "all" entry on top, and sets the range to the current month. The
 * two date handlers stop the end from staying before the start by moving the other picker. The
 * output button checks the range and runs two queries with the same dates and customer. It groups
 * their rows by 請求先no into PaymentDiffData objects in first-seen order and hands that list to
 * excelOutput.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.IO;

using CommonClassLib;
using CommonClassLib.Db;

namespace PaymentDiff
{
    public partial class PaymentDiffForm : Form
    {
        /// <summary>
        /// Id of the "all" combo entry; btn_Output_Click passes it through int.Parse, so it must
        /// stay a valid integer string.
        /// </summary>
        private static string _AllCode = "-1";
        private static string _AllName = "全て";

        #region excel操作用フィールド
        /// <summary>
        /// First worksheet row for customer blocks; rows above hold the header cells C3 to C5
        /// written in excelOutput.
        /// </summary>
        private static int startRow = 9;
        /// <summary>
        /// Each written block spans columns B through J, nine columns wide.
        /// </summary>
        private static string fromRangeFormat = "B{0}";
        private static string toRangeFormat = "J{0}";
        #endregion

        #region 共通

        private void ShowErrorDialog(string msg)
        {
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error,
                                MessageBoxDefaultButton.Button1);
        }

        #endregion

        #region 初期化
        public PaymentDiffForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// フォームのロード完了時に呼ばれます
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void PaymentDiffForm_Load(object sender, EventArgs e)
        { 
            //フォームタイトルにビルド番号を付与
            this.Text = String.Format("{0} [Rev {1}]", this.Text, CommonClassLib.Globals.InitParam.VERSION);

            //課モード追加     
            #region CM
            if (CommonClassLib.Globals.InitParam.Mode.AppMode.Equals(CommonProcessLib.CommonConstantClass.APP_MODE_CM))
            {
                //icon
                this.Icon = global::PayMaster.Properties.Resources.iconM;

                //背景色
                this.BackColor = CommonProcessLib.CommonConstantClass.CM_FORM_COLOR;
            }
            #endregion

            // Exceptions from filling the combo box are rethrown out of this Load handler.
            SetCustomerNameComboBox();

            DateTime today = System.DateTime.Now;

            //起動時の開始、終了日付を設定
            this.dtp_Start.Value = new DateTime(today.Year, today.Month, 1);
            // For a 30-day month, start becomes day 1 and end day 30; end is set last, so anything
            // the start handler did to it is overwritten, and the end handler then sees a
            // non-negative span.
            int daysCount = DateTime.DaysInMonth(today.Year, today.Month);
            this.dtp_End.Value = new DateTime(today.Year, today.Month, daysCount);
        }
        #endregion

        private void SetCustomerNameComboBox()
        {
            DBAccess dba = null;
            try
            {
                // Each call opens its own connection; the finally block disconnects it even when
                // the query throws.
                dba = new DBAccess(CommonClassLib.Globals.InitParam);
                dba.Connect();
                
                CommonControlsLib.Controls.CustomComboBoxItemType ct;
                DataRowCollection billingRows = dba.Select請求先マスター();
                foreach (DataRow dr in billingRows)
                {
                    ct = new CommonControlsLib.Controls.CustomComboBoxItemType(dr["請求先no"].ToString(),dr["請求先名"].ToString());
                    this.cmb_CustomersData.Items.Add(ct);
                }

                // Inserted at index 0 after the loop so the "all" entry is first and selected by
                // default.
                ct = new CommonControlsLib.Controls.CustomComboBoxItemType(_AllCode, _AllName);
                this.cmb_CustomersData.Items.Insert(0,ct);
                this.cmb_CustomersData.SelectedIndex = 0;
            }
            catch(Exception er)
            {
                throw er;
            }
            finally
            {
                if (dba != null)
                {
                    dba.Disconnect();
                }
            }
        }

        #region イベント
        private void btn_Output_Click(object sender, EventArgs e)
        {
            DBAccess dba = null;

            try
            {
                if (dtp_Start.Value == null || dtp_End.Value == null)
                {
                    ShowErrorDialog("開始日、または終了日が入力されていません");
                    return;
                }

                // Only a negative span is rejected; equal start and end values are accepted.
                TimeSpan ts = (TimeSpan)(dtp_End.Value - dtp_Start.Value);
                if (ts.TotalMilliseconds < 0)
                {
                    ShowErrorDialog("終了日付が開始日付よりも小さいです"); 
                    return;
                }

                dba = new DBAccess(Globals.InitParam);
                dba.Connect();

                // The radio choice becomes 1 for the ◯ button and 0 for ×; only the
                // scheduled-payment query receives it.
                int sendTarget = 0;
                //送付対象確認
                if (rbt_Send.Checked)
                {
                    sendTarget = 1;
                }
                else
                {
                   sendTarget = 0;
                }

                //指定日付間の指定請求先入金予定情報を取得
                DataRowCollection scheduledPaymentRows = dba.Select入金予定情報(dtp_Start.Value.Value, dtp_End.Value.Value, int.Parse(cmb_CustomersData.SelectedItem.Id),
                    sendTarget);

                //指定日付間の指定請求先入金情報を取得
                DataRowCollection paymentRows = dba.Select入金情報(dtp_Start.Value.Value, dtp_End.Value.Value, int.Parse(cmb_CustomersData.SelectedItem.Id));

                //検索結果を元に、出力用のデータを作成する
                List<PaymentDiffData> diffDatas = new List<PaymentDiffData>();

                // Grouping uses a linear search of diffDatas for each row, and a customer object
                // is created only on its first row, so order follows first appearance.
                PaymentDiffData diffData;
                //入金予定情報から、売掛金リストを作成
                foreach (DataRow dr in scheduledPaymentRows)
                {
                    diffData = null;
                    // Unboxing to int throws if the column holds another type; the catch below
                    // shows that message.
                    int cCode = (int)dr["請求先no"];

                    foreach (var i in diffDatas)
                    {
                        if (i.請求先no == cCode)
                        {
                            diffData = i;
                            break;
                        }
                    }

                    if (diffData == null)
                    {
                        //売掛金リストに無い請求先だった場合は、リストを作成し追加する
                        diffData = new PaymentDiffData(cCode, dr["請求先名"].ToString(), dr["会社名"].ToString());
                        diffDatas.Add(diffData);
                    }

                    diffData.add入金予定情報(dr);
                }

                //入金情報テーブルから、売掛金リストを作成
                foreach (DataRow dr in paymentRows)
                {
                    diffData = null;
                    int cCode = (int)dr["請求先no"];

                    foreach (var i in diffDatas)
                    {
                        if (i.請求先no == cCode)
                        {
                            diffData = i;
                            break;
                        }
                    }

                    if (diffData == null)
                    {
                        //入金予定情報から作られたリストに請求先が存在しない場合は、リストを作成して追加する
                        diffData = new PaymentDiffData(cCode, dr["請求先名"].ToString(), string.Empty);
                        diffDatas.Add(diffData);
                    }
                    diffData.add入金情報(dr);
                }

                //エクセルに金額を突合せを出力する
                excelOutput(diffDatas);
            }
            catch (Exception er)
            {
                this.ShowErrorDialog(er.Message);
            }
            finally
            {
                if (dba != null)
                {
                    dba.Disconnect();
                }
            }
        }

        /// <summary>
        /// エクセルに金額の突合せ結果を出力する
        /// </summary>
        /// <param name="diffDatas"></param>
        private void excelOutput(List<PaymentDiffData> diffDatas)
        {
            CommonProcessLib.ExcelOutput.ExcelObject excl = null;
            try
            {
                string output = string.Empty;

                //出力ファイル名を設定
                string filename = string.Format("入金金額突合せ一覧({0}).xls", System.DateTime.Now.ToString("yyyyMMdd"));

                //保存先の指定
                DialogResult ret = CommonProcessLib.CommonFileDialog.showSaveFileDialog(ref output, filename, "Excelファイル(*.xls)|*.xls;");
                // Cancelling the dialog returns before any file is copied or created.
                if (ret != System.Windows.Forms.DialogResult.OK)
                {
                    return;
                }
                
                //テンプレートを取得
                string templateFilePath = Directory.GetCurrentDirectory() + @"\PaymentDiffExcel\PaymentDiffExcel.xls";

                // Overwrite is true, so an existing file at the chosen path is replaced by the
                // template before filling.
                File.Copy(templateFilePath, output, true);

                excl = new CommonProcessLib.ExcelOutput.ExcelObject(false, false, output);

                // Number of rows used so far below startRow; it sets where the next block starts.
                int nextRow = 0;

                int total = diffDatas.Count;

                excl.setRangeValue("C3", "C3", dtp_Start.Value.Value.ToString("yyyy/MM/dd"));
                excl.setRangeValue("C4", "C4", dtp_End.Value.Value.ToString("yyyy/MM/dd"));
                excl.setRangeValue("C5", "C5", this.cmb_CustomersData.SelectedItem.Name);

                for (int i = 0; i < total; i++)
                {
                    PaymentDiffData diffData = diffDatas[i];
                    int count = diffData.getMaxCount();
                    object[,] data = diffData.getObjectData();

                    string fromRange = string.Format(fromRangeFormat, startRow + nextRow);
                    // Example: the first block with 3 array rows goes to B9:J11. If getMaxCount
                    // returns 3, nextRow becomes 3 and the next block starts at B12. The range end
                    // comes from the array's row count, while the advance comes from getMaxCount.
                    string toRange = string.Format(toRangeFormat, startRow + nextRow + (data.GetLength(0) -1 ));

                    excl.setRangeValue(fromRange, toRange, data);

                    nextRow += count;
                }

                //一行おきに色を変える
                for (int i = 0; i < nextRow; i++)
                {
                    string fromRange = string.Format(fromRangeFormat, startRow + i);
                    string toRange = string.Format(toRangeFormat, startRow + i);

                    excl.SetLine(fromRange, toRange);
                }

                excl.ExcelSave();
                excl.Visible(true);
                
            }
            catch (Exception er)
            {
                // On failure the workbook is closed before rethrowing to btn_Output_Click; Release
                // in finally runs on both paths.
                if (excl != null)
                {
                    excl.CloseBook();
                }

                throw er;
            }
            finally
            {
                if (excl != null)
                {
                    excl.Release();
                }
            }
        }

        private void btnBack_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void dtp_Start_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (this.dtp_Start.Value == null || this.dtp_End.Value == null)
                {
                    return;
                }

                // TimeSpan.Days truncates toward zero, so an end earlier than the start by less
                // than a whole day yields 0 and no adjustment.
                TimeSpan ts = (TimeSpan)(this.dtp_End.Value - this.dtp_Start.Value);

                this.txt_DayDiff.Text = ts.Days.ToString();

                if (ts.Days < 0)
                {
                    DateTime start = (DateTime)this.dtp_Start.Value;

                    // The end is set to one day before the same day next month; AddMonths clamps
                    // the day, so a start on the 31st before a 30-day month gives the 30th, then
                    // the 29th.
                    start = start.AddMonths(1);
                    start = start.AddDays(-1);

                    // Setting the end fires dtp_End_ValueChanged, which now sees a non-negative
                    // span and leaves the start alone.
                    dtp_End.Value = start;
                }
            }
            catch(Exception er)
            {
                this.ShowErrorDialog(er.Message);
            }
        }

        private void dtp_End_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (this.dtp_Start.Value == null || this.dtp_End.Value == null)
                {
                    return;
                }

                TimeSpan ts = (TimeSpan)(this.dtp_End.Value - this.dtp_Start.Value);

                this.txt_DayDiff.Text = ts.Days.ToString();

                if (ts.Days < 0)
                {
                    DateTime end = (DateTime)this.dtp_End.Value;

                    // The start moves to the same day one month earlier, for example from the 10th
                    // to the 10th of the previous month; the start handler it triggers then sees a
                    // positive span.
                    end = end.AddMonths(-1);

                    dtp_Start.Value = end;
                }
            }
            catch(Exception er)
            {
                this.ShowErrorDialog(er.Message);
            }
        }
        #endregion
    }
}
