/*
 * Part of the sales entry form that fills its lookup lists from the database on load and turns a
 * set of instruction-sheet rows into customer, billing and grid line data. The load handler opens
 * one DBAccess connection and fills several controls: the taxation method, tax category, sales
 * staff and customer combos, and the unit and detail grid column sources. It then sets today's
 * document date, fetches the tax data and disconnects whether or not a step failed. Reflection
 * relies on those combos and on the tax data: it selects customer, sales staff and billing
 * entries, converts unit prices with the tax factor, rebuilds the grid and sets
 * _isInstructionsNumber only at the end. The radio button handlers use that flag and the stored
 * instruction data to colour a group box when the current choice differs from the loaded status.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CommonClassLib;
using CommonClassLib.Db;
using DatType;
using DatType.SalesInput;
using DatType.InstructionsNumber;
using System.Windows.Forms;
using System.Linq;
using CommonProcessLib;
using CommonControlsLib.Controls;

namespace SalesInput
{
    /// <summary>
    /// 売上入力フォーム
    /// </summary>
    public partial class SalesInputForm : Form
    {
        #region 初期化

        #region 画面初期化
        /// <summary>
        /// 画面ロード時処理
        /// 一覧（課税方法、税区分、単位、明細区分、営業担当、顧客）を取得し、伝票日付に本日とその日の消費税を設定する
        /// </summary>
        private void SalesInputForm_Load(object sender, EventArgs e)
        {
            // db starts as null so the finally block can tell whether a connection object exists
            // that needs Disconnect.
            DBAccess db = null;
            try
            {
                db = new DBAccess(Globals.InitParam);
                db.Connect();

                // 課税方法・税区分（区分コードが Id。税区分は未選択あり）
                foreach (DataRow row in db.Select区分マスターFor区分id(CommonConstantClass.区分id_課税方法))
                {
                    // The item key is the 区分コード and the text is the 名称; unlike tax category,
                    // taxation method gets no blank entry, so index 0 below selects the first
                    // master row.
                    this.cmb_TaxationMethod.Items.Add(new CustomComboBoxItemType(row["区分コード"].ToString(), row["名称"].ToString()));
                }
                this.cmb_TaxCategory.Items.Add(new CustomComboBoxItemType(CommonConstantClass._BlankCode, CommonConstantClass._BlankName));
                foreach (DataRow row in db.Select区分マスターFor区分id(CommonConstantClass.区分id_税区分))
                {
                    this.cmb_TaxCategory.Items.Add(new CustomComboBoxItemType(row["区分コード"].ToString(), row["名称"].ToString()));
                }
                // With no 課税方法 rows, SelectedIndex 0 throws and the catch shows the message
                // instead of finishing the load.
                this.cmb_TaxationMethod.SelectedIndex = 0;
                this.cmb_TaxCategory.SelectedIndex = 0;

                // 単位（未選択あり）
                DataTable unitTable = new DataTable();
                unitTable.Columns.Add("Display");
                unitTable.Columns.Add("Value", typeof(int));
                // Cloned before any row is added, so detailTable gets the same Display/Value
                // schema with Value typed int, but starts empty and gets no blank row.
                DataTable detailTable = unitTable.Clone();
                // _BlankCode has to parse as int because Value is an int column; otherwise
                // int.Parse throws and the rest of the load is skipped.
                unitTable.Rows.Add(CommonConstantClass._BlankName, int.Parse(CommonConstantClass._BlankCode));
                foreach (DataRow row in db.Select区分マスターFor区分id(CommonConstantClass.区分id_単位))
                {
                    // Putting 区分コード into the int column converts it, so a non-numeric code makes
                    // Rows.Add throw.
                    unitTable.Rows.Add(row["名称"], row["区分コード"]);
                }
                this.clm_Unit.DataSource = unitTable;

                // 明細区分（売上項目マスター）
                this._DetailDatas = db.Select売上項目マスター();
                foreach (DataRow row in this._DetailDatas)
                {
                    detailTable.Rows.Add(row["工程詳細名"], row["売上項目id"]);
                }
                this.clm_Detail.DataSource = detailTable;
                // Mono は列の DataSource を既にある行（新規行）のセルに反映しないため、セルにも設定する
                foreach (DataGridViewRow row in this.grid.Rows)
                {
                    ((DataGridViewComboBoxCell)row.Cells[this.clm_Unit.Index]).DataSource = unitTable;
                    ((DataGridViewComboBoxCell)row.Cells[this.clm_Detail.Index]).DataSource = detailTable;
                }

                // 営業担当（未選択あり）
                this.cmb_Sales.Items.Add(new CustomComboBoxItemType(CommonConstantClass._BlankCode, CommonConstantClass._BlankName));
                // Each item is keyed by 社員id with 氏名 as text, after the blank entry that index 0
                // selects.
                foreach (DataRow row in db.Select社員マスター())
                {
                    this.cmb_Sales.Items.Add(new CustomComboBoxItemType(row["社員id"].ToString(), row["氏名"].ToString()));
                }
                this.cmb_Sales.SelectedIndex = 0;

                // 顧客（Id 得意先コード、_Code 顧客ID。未選択の _Code も数値）
                this.cmb_CustomerName.Items.Add(new CustomComboBoxItemType(CommonConstantClass._BlankCode, CommonConstantClass._BlankName, CommonConstantClass._BlankCode));
                // Each customer item carries 得意先コード as Id and 顧客id as _Code; Reflection looks
                // customers up by _Code and shows the Id in the code box.
                foreach (DataRow row in db.Select顧客マスター())
                {
                    this.cmb_CustomerName.Items.Add(new CustomComboBoxItemType(row["得意先コード"].ToString(), row["会社名"].ToString(), row["顧客id"].ToString()));
                }
                // 未選択の顧客を選ぶと、請求先も未選択の一覧になる
                this.cmb_CustomerName.SelectedIndex = 0;

                // 伝票日付（本日）とその日の消費税
                this.dtp_DocumentDate.Value = DateTime.Today;
                // Kept after the date assignment so any read of dtp_DocumentDate inside it sees
                // today.
                this.getConsumptionTaxTableData();
            }
            catch (Exception ex)
            {
                // Lists filled before a failure stay filled; the remaining steps of the load are
                // skipped.
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                if (db != null)
                {
                    // Runs on success and failure alike, so the connection is released even when a
                    // lookup throws.
                    db.Disconnect();
                }
            }
        }
        #endregion

        #region 指示書番号データ初期化
        /// <summary>
        /// 指示書番号データ初期化
        /// </summary>
        /// <param name="DataRowCollectionList">指示書データ</param>
        private void Reflection(List<DataRow> DataRowCollectionList)
        {
            try
            {
                // An empty list shows a message and returns before _instructionsNumberData is
                // replaced, so the previous instruction data stays.
                if (DataRowCollectionList.Count == 0)
                {
                    this.ShowDefaultErrorMessageBox("データが見つかりませんでした");
                    return;
                }
                // The fresh instance is created before the checks, so a mismatch found below
                // leaves an empty InstructionsNumberData while the grid keeps its earlier lines.
                this._instructionsNumberData = new InstructionsNumberData();

                // データチェック
                DataRow DataRow = null;
                for (int i = 0; i < DataRowCollectionList.Count; i++)
                {
                    DataRow = DataRowCollectionList[i];
                    // 値チェック
                    string CustomerID = DataRow["顧客id"].ToString();

                    // リストから"請求先no"を取得
                    string BillingID = DataRow["請求先no"].ToString();

                    // Every later row is compared with row i, so the set passes only when all rows
                    // share one 顧客id and one 請求先no; customer ids 10, 10, 11 fail at i = 0, j = 2.
                    // Customer is checked before billing for each pair, and only the first
                    // mismatch is reported.
                    for (int j = i + 1; j < DataRowCollectionList.Count; j++)
                    {
                        DataRow checkDataRow = DataRowCollectionList[j];
                        string checkCustomerID = checkDataRow["顧客id"].ToString();
                        string checkBillingID = checkDataRow["請求先no"].ToString();

                        // 値チェック
                        if (!CustomerID.Equals(checkCustomerID))
                        {
                            this.ShowDefaultErrorMessageBox("顧客IDが一致しません");
                            return;
                        }

                        if (!BillingID.Equals(checkBillingID))
                        {
                            this.ShowDefaultErrorMessageBox("請求先NOが一致しません");
                            return;
                        }
                    }
                }

                // After the checks, row 0 stands for all rows and supplies the customer, sales
                // staff and billing values below.
                DataRow = DataRowCollectionList[0];
                string estimateNum = string.Empty;
                string processMemo = string.Empty;
                string costQuoteNo = string.Empty;

                foreach (DataRow row in DataRowCollectionList)
                {
                    // A number is added only if its text is not already inside the accumulated
                    // string; an empty 見積番号 gives IndexOf 0 and is never added. Rows A1, A1, B2
                    // yield A1 and B2, each followed by a newline.
                    if (estimateNum.IndexOf(row["見積番号"].ToString()) == -1)
                    {
                        estimateNum += row["見積番号"].ToString();
                        estimateNum += Environment.NewLine;
                        // costQuoteNo gets the same estimate number, then the four 見積書 columns are
                        // merged in by setDataRowData, whose return value replaces the string each
                        // time.
                        costQuoteNo += row["見積番号"].ToString() + Environment.NewLine;
                    }

                    costQuoteNo = this.setDataRowData(row, "見積書1no", costQuoteNo);
                    costQuoteNo = this.setDataRowData(row, "見積書2no", costQuoteNo);
                    costQuoteNo = this.setDataRowData(row, "見積書3no", costQuoteNo);
                    costQuoteNo = this.setDataRowData(row, "見積書4no", costQuoteNo);

                    string strSalesNote = "売上連絡用メモ";
                    // The memo column is optional in the input rows; when present, memos are
                    // deduplicated the same way as estimate numbers.
                    if (row.Table.Columns.Contains(strSalesNote) && processMemo.IndexOf(row[strSalesNote].ToString()) == -1)
                    {
                        processMemo += row[strSalesNote].ToString();
                        processMemo += Environment.NewLine;
                    }
                }
                this.tbx_EstimateNum.Text = estimateNum;
                this.txb_CostQuoteNo.Text = costQuoteNo;
                this.txb_ProcessMemo.Text = processMemo;

                // 顧客名をセット
                foreach (CustomComboBoxItemType item in cmb_CustomerName.Items)
                {
                    // Matching uses _Code (顧客id), not Id; the first match is selected and the loop
                    // stops. If none matches, the combo keeps its current selection.
                    if (item._Code.Equals(DataRow["顧客id"].ToString()))
                    {
                        cmb_CustomerName.ItemSelect(item.Id);

                        // The code box shows the item's Id (得意先コード), and that same text is stored
                        // as CustomerID in the instruction data.
                        this.tbx_CustomerCode.Text = item.Id;
                        _instructionsNumberData.CustomerID = this.tbx_CustomerCode.Text;
                        // beforeColor is the colour the status handlers use for a value equal to
                        // the loaded one.
                        this.lbl_Customer.ForeColor = beforeColor;

                        break;
                    }
                }

                // 営業担当者をセット
                if (DataRow["営業担当者"] != null)
                {
                    // A database null comes back from the DataRow indexer as DBNull, not null, so
                    // it passes this check and is stored as an empty string.
                    _instructionsNumberData.SalesRepresentative = DataRow["営業担当者"].ToString();
                    this.cmb_Sales.ItemSelect(_instructionsNumberData.SalesRepresentative);
                    this.lbl_Sales.ForeColor = beforeColor;
                }

                // _Code parses as int for the blank item too, as the load code notes; a false
                // result shows an error, closes the form and skips the billing and grid steps.
                if (!setBillingData(int.Parse(this.cmb_CustomerName.SelectedItem._Code)))
                {
                    string errorMessage = "顧客に対して、請求先が登録されていません。" + Environment.NewLine + "顧客登録画面で請求先を登録してください";
                    this.ShowDefaultErrorMessageBox(errorMessage);
                    this.Close();
                    return;
                }

                // 取得できた、請求先NOをセット
                if (DataRow["請求先no"] != null)
                {
                    string billing = DataRow["請求先no"].ToString();
                    // An empty 請求先no leaves billing, dates and tax settings untouched.
                    if (!string.IsNullOrEmpty(billing))
                    {
                        cmb_Billing.ItemSelect(billing);
                        
                        this.txb_Billing.Text = billing;
                        _instructionsNumberData.BillingID = this.txb_Billing.Text;
                        this.lbl_Billing.ForeColor = beforeColor;

                        // Both date pickers are cleared first; setBillingDate and setDatePayment
                        // then read _MasterCustomerRegData only after getBillingData has run for
                        // the selected billing Id.
                        dtp_BillingDate.Value = null;
                        dtp_DatePayment.Value = null;
                        getBillingData(int.Parse(this.cmb_Billing.SelectedItem.Id));

                        _instructionsNumberData.BillingDate = this.setBillingDate(_MasterCustomerRegData);
                        this.lbl_BillingDate.ForeColor = beforeColor;

                        _instructionsNumberData.DatePayment = this.setDatePayment(_MasterCustomerRegData);
                        this.lbl_DatePayment.ForeColor = beforeColor;

                        // This runs before the line loop, which reads cmb_TaxationMethod to decide
                        // how 単価 is interpreted.
                        setTaxCategoryANDTaxationMethod();
                    }
                }

                List<SalesInputData> SalesListDatas = new List<SalesInputData>();

                
                bool isTax;

                // 売上入力リストに、データをセット
                foreach (DataRow drow in DataRowCollectionList)
                {
                    isTax = false;
                    // With taxation method Id "2", 単価 goes into UnitPriceTax; any other Id puts it
                    // into UnitPrice.
                    if (cmb_TaxationMethod.SelectedItem.Id.Equals("2")){
                        isTax = true;
                    }else{
                        isTax = false;
                    }

                    SalesInputData SalesInputData = new SalesInputData();
                    // A non-numeric slip number makes int.Parse throw, which ends the whole import
                    // in the catch below.
                    if (!string.IsNullOrEmpty(this.tbx_SlipNum.Text))
                    {
                        SalesInputData.SlipNum = int.Parse(this.tbx_SlipNum.Text);
                    }
                    SalesInputData.MoreContent = drow["売上項目id"].ToString();
                    SalesInputData.MoreNum = null;

                    string strModelName = string.Empty;
                    string strDetailName = string.Empty;
                    if (drow["品名"] != null && !string.IsNullOrEmpty(drow["品名"].ToString()))
                    {
                        strModelName = drow["品名"].ToString();
                    }
                    if (drow["詳細名称"] != null && !string.IsNullOrEmpty(drow["詳細名称"].ToString()))
                    {
                        strDetailName = drow["詳細名称"].ToString();
                    }

                    // ModelName joins 品名 and 詳細名称 with a comma only when both are present; with
                    // one, that one is used, and with neither it stays empty. For example 品名 "Box"
                    // and an empty 詳細名称 give "Box".
                    if (string.IsNullOrEmpty(strModelName) || string.IsNullOrEmpty(strDetailName))
                    {
                        string strModel = string.Empty;
                        if (!string.IsNullOrEmpty(strModelName))
                        {
                            strModel = strModelName;
                        }
                            
                        if (!string.IsNullOrEmpty(strDetailName))
                        {
                            strModel = strDetailName;
                        }

                        SalesInputData.ModelName = strModel;
                    } else {
                        SalesInputData.ModelName = string.Format("{0},{1}", strModelName, strDetailName);
                    }

                    // Quantity and Unit are set only when the text parses as int; otherwise the
                    // properties keep whatever SalesInputData starts with.
                    int quantity = 0;
                    if (int.TryParse(drow["数量"].ToString(), out quantity))
                    {
                        SalesInputData.Quantity = quantity;
                    }

                    int unit = 0;
                    if (int.TryParse(drow["単位"].ToString(), out unit))
                    {
                        SalesInputData.Unit = unit;
                    }


                    // 消費税 is used as a multiplier: if it were 1.1, a tax-included 1100 gives
                    // UnitPrice 1000, and a tax-excluded 1000 gives UnitPriceTax 1100. A failed
                    // parse leaves the parsed side unset, but the other side is still computed
                    // from it.
                    if (isTax)
                    {
                        decimal unitPriceTax = 0;
                        if (decimal.TryParse(drow["単価"].ToString(), out unitPriceTax))
                        {
                            SalesInputData.UnitPriceTax = (double)unitPriceTax;
                        }
                        SalesInputData.UnitPrice = SalesInputData.UnitPriceTax / _consumptionTaxTableData.消費税;
                    }
                    else
                    {
                        decimal unitPrice = 0;
                        if (decimal.TryParse(drow["単価"].ToString(), out unitPrice))
                        {
                            SalesInputData.UnitPrice = (double)unitPrice;
                        }
                        SalesInputData.UnitPriceTax = SalesInputData.UnitPrice * _consumptionTaxTableData.消費税;
                    }

                SalesInputData.ProcessName = drow["工程名"].ToString();
                // 売上項目id and 工程詳細no follow the same parse-or-leave rule as quantity and unit.
                int revenueItemId = 0;
                if(int.TryParse(drow["売上項目id"].ToString(), out revenueItemId))
                {
                    SalesInputData.RevenueItemId = revenueItemId;
                }

                int processDetailsNo= 0;
                if(int.TryParse(drow["工程詳細no"].ToString(), out processDetailsNo))
                {
                    SalesInputData.ProcessDetailsNo = processDetailsNo;
                }

                SalesInputData.ProcessMoreName=drow["工程詳細名"].ToString();

                string strInstructionsNo = "指示書no";

                    // 指示書no is optional, so rows without that column leave InstructionsNo unset.
                    if (drow.Table.Columns.Contains(strInstructionsNo))
                    {
                        SalesInputData.InstructionsNo = drow[strInstructionsNo].ToString();
                    }

                    SalesListDatas.Add(SalesInputData);

                    // データ格納用※最後にデータを表示する際に使用する情報
                    _instructionsNumberData.salesListDatas.Add(SalesInputData.DeepCopy());
                }

                // In update mode the lines already on the form are queued in _DeleteSalesListDatas
                // before the list is replaced; doing it after the assignment below would queue the
                // new lines instead.
                if(_type == SalesInputFormType.SalesInputFormType_UpData)
                {
                    foreach(var data in _SalesListDatas)
                    {
                        _DeleteSalesListDatas.Add(data);
                    }
                }


                this._SalesListDatas = SalesListDatas;


                // 一旦削除してから設定する
                this.grid.Rows.Clear();

                // 売上入力画面のグリッドビューにデータをセット
                foreach (SalesInputData data in _SalesListDatas)
                {
                    // setGridData is called once per line, in input order, on the cleared grid.
                    setGridData(data);
                }

                _instructionsNumberData.DocumentDate = null;

                this.setUnitPrice();
                // The flag is set last, so the status handlers start comparing only after a
                // complete import; an exception earlier leaves it unchanged.
                _isInstructionsNumber = true;
            }

            catch (Exception e)
            {
                // Errors, including parse failures, are shown without rolling back controls
                // already updated.
                MessageBox.Show(e.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion

        #region 実稼働チェック
        private void rbt_Real_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                // Nothing happens until an import has finished and a registration status was
                // loaded; rbt_Real checked maps to 1, unchecked to 0.
                if (this._isInstructionsNumber && _instructionsNumberData.RegistrationStatus != null)
                {
                    int checkedValue = 0;
                    if (this.rbt_Real.Checked)
                    {
                        checkedValue = 1;
                    }
                    else
                    {
                        checkedValue = 0;
                    }

                    // A difference from the stored status paints the group box with changeColor;
                    // going back to the stored value restores beforeColor.
                    if (_instructionsNumberData.RegistrationStatus != checkedValue || _instructionsNumberData.RegistrationStatus == null)
                    {
                        this.grb_RegistrationStatus.ForeColor = changeColor;
                    }
                    else
                    {
                        this.grb_RegistrationStatus.ForeColor = beforeColor;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion

        #region 送信ステータス

        /// <summary>
        /// 送信ステータス
        /// </summary>
        private void checkSendStatus()
        {
            // Same rule as the registration status, applied to sendStatus, with rbt_Send checked
            // meaning 1.
            if (this._isInstructionsNumber && _instructionsNumberData.sendStatus != null)
            {
                int checkedValue = 0;
                if (this.rbt_Send.Checked)
                {
                    checkedValue = 1;
                }
                else
                {
                    checkedValue = 0;
                }

                if (_instructionsNumberData.sendStatus != checkedValue || _instructionsNumberData.sendStatus == null)
                {
                    this.sendStatusBox.ForeColor = changeColor;
                }
                else
                {
                    this.sendStatusBox.ForeColor = beforeColor;
                }
            }
        }
        /// <summary>
        /// Both send radio buttons route here; since checkSendStatus reads only rbt_Send.Checked,
        /// either event gives the same result.
        /// </summary>
        private void rbt_Send_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                checkSendStatus();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void rbt_NotSend_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                checkSendStatus();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion

        #endregion
        #region 破棄
        /// <summary>
        /// 破棄
        /// </summary>
        /// <param name="disposing">破棄する場合</param>
        protected override void Dispose(bool disposing)
        {
            // components is released only on an explicit dispose with a non-null container;
            // base.Dispose runs in both cases.
            if( disposing && ( components != null ) )
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }
        #endregion
    }
}
