/*
 * Validates a sales slip, saves it to the database and writes a delivery note workbook from an
 * Excel template. btn_Entry_Click first runs checkEntryData. It then opens one transaction that
 * numbers the slip, inserts the header and one detail record per item of _SalesListDatas, and
 * caches the billing address in _billingMasterData. After the commit it calls printingInvoice,
 * which reads that cached address, the slip number now in tbx_SlipNum, and the detail cells of the
 * grid. Pasting inserts a row into the grid and into _SalesListDatas at the same index, so the two
 * stay in the same order. The remaining handlers attach the row menu, filter keys and set the IME
 * mode for each column.
 */
using System;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using CommonClassLib.Db;
using System.IO;
using CommonProcessLib;
using CommonControlsLib.Controls;
using DatType.SalesInput;

namespace SalesInput
{
    public partial class SalesInputForm : Form
    {
        /// <summary>
        /// 入力チェック処理
        /// </summary>
        /// <returns>true:OK、false:NG</returns>
        private bool checkEntryData()
        {
            // Declared outside the try so that the finally block can disconnect. It stays null
            // when a header check returns early, and then no disconnect is attempted.
            DBAccess db = null;
            try
            {
                string msg = string.Empty;
                //顧客チェック
                if (this.cmb_CustomerName.SelectedItem == null
                    || string.IsNullOrEmpty(this.cmb_CustomerName.SelectedItem.Id)
                    || this.cmb_CustomerName.SelectedItem.Id == CommonProcessLib.CommonConstantClass._BlankCode)            
                {
                    // Each failed check shows one message, moves focus to the control at fault and
                    // returns false. The first failure stops all later checks, so the user sees
                    // only one error at a time.
                    this.ShowDefaultErrorMessageBox("顧客 が選択されていません");
                    cmb_CustomerName.Focus();
                    return false;
                }

                // The sales staff combo must have an Id that is neither empty nor the blank code.
                // Unlike the customer check above, SelectedItem itself is not tested for null
                // here.
                if (string.IsNullOrEmpty(this.cmb_Sales.SelectedItem.Id) 
                    || this.cmb_Sales.SelectedItem.Id == CommonProcessLib.CommonConstantClass._BlankCode)
                {
                    this.ShowDefaultErrorMessageBox("営業担当 が選択されていません");
                    cmb_Sales.Focus();
                    return false;
                }

                //請求先
                if (CommonProcessLib.CommonConstantClass._BlankCode.Equals(this.cmb_Billing.SelectedItem.Id))
                {
                    // The billing check rejects only the blank code, so an empty Id passes this
                    // test.
                    this.ShowDefaultErrorMessageBox("請求先 が選択されていません");
                    cmb_Billing.Focus();
                    return false;
                }

                //請求日Blank
                if (!this.dtp_BillingDate.Value.HasValue)
                {
                    // The billing date and payment date pickers hold nullable values, and both
                    // must have a date before the connection is opened.
                    this.ShowDefaultErrorMessageBox("請求日 が指定されていません");
                    dtp_BillingDate.Focus();
                    return false;
                }

                //入金予定日Blank
                if (!this.dtp_DatePayment.Value.HasValue)
                {
                    this.ShowDefaultErrorMessageBox("入金予定日 が指定されていません");
                    dtp_DatePayment.Focus();
                    return false;
                }
                // The connection is opened only once the header checks pass. The grid loop below
                // needs it to look up instruction numbers, and the finally block always closes it.
                db = new DBAccess(CommonClassLib.Globals.InitParam);
                db.Connect();

                //明細が存在しない場合
                if (grid.Rows.Count == 1)
                {
                    // A count of one means the grid holds only its trailing new-entry row, so
                    // there is no detail line to register.
                    this.ShowDefaultErrorMessageBox("登録できるデータがありません");
                    return false;
                }

                //売上処理閲覧レベル
                int salesLevel = -1;

                if (salesLevel == 2)
                {
                    msg = "作業指示書番号が入力されていません。登録作業を継続しますか？" + Environment.NewLine + "継続を行った場合、売上マスターには登録されません";
                    DialogResult result = MessageBox.Show(msg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (result == DialogResult.No)
                    {
                        return false;//いいえ
                    }
                }

                // Every row except the new-entry row is checked in order. Messages report i + 1,
                // so the grid's third row is shown as row 3.
                for (int i = 0; i < grid.Rows.Count; i++)
                {
                    DataGridViewRow row = grid.Rows[i];
                    if (row.IsNewRow == false)
                    {
                        //作業指示書番号に値がはいっていてかつ、明細区分が未入力の場合にエラー
                        if (row.Cells[this.clm_InstructionsNumber.Name].Value != null &&
                            string.IsNullOrEmpty(row.Cells[this.clm_InstructionsNumber.Name].Value.ToString()) == false)
                        {
                            // A detail class is required only on rows that carry an instruction
                            // number.
                            if (row.Cells[this.clm_Detail.Name].Value == null || string.IsNullOrEmpty(row.Cells[this.clm_Detail.Name].Value.ToString()))
                            {
                                msg = string.Format("{0}の{1}行目が入力されていません", clm_Detail.HeaderText, i + 1);
                                ShowDefaultErrorMessageBox(msg);
                                grid.Focus();
                                row.Cells[this.clm_Detail.Name].Selected = true;
                                return false;
                            }
                        }
                        //指示書番号存在チェック
                        if (row.Cells[this.clm_InstructionsNumber.Name].Value != null &&
                            string.IsNullOrEmpty(row.Cells[this.clm_InstructionsNumber.Name].Value.ToString()) == false)
                        {
                            // Each non-empty instruction number must exist in the business master,
                            // which is why the connection was opened before this loop.
                            bool isExist = db.is業務マスターFor指示書番号(row.Cells[this.clm_InstructionsNumber.Name].Value.ToString());
                            if (isExist == false)
                            {
                                msg = string.Format("{0}の{1}行目。存在しない指示書番号です", clm_InstructionsNumber.HeaderText, i + 1);
                                ShowDefaultErrorMessageBox(msg);
                                grid.Focus();
                                row.Cells[this.clm_InstructionsNumber.Name].Selected = true;
                                return false;
                            }
                        }


                        // The model name, quantity and unit price checks test only for null. A
                        // cell that holds an empty value still passes.
                        if (row.Cells[this.clm_ModelName.Name].Value == null)
                        {
                            msg = string.Format("{0}の{1}行目が入力されていません", clm_ModelName.HeaderText, i + 1);
                            ShowDefaultErrorMessageBox(msg);
                            grid.Focus();
                            row.Cells[this.clm_ModelName.Name].Selected = true;
                            return false;
                        }

                        if (row.Cells[this.clm_Quantity.Name].Value == null)
                        {
                            msg = string.Format("{0}の{1}行目が入力されていません", clm_Quantity.HeaderText, i + 1);
                            ShowDefaultErrorMessageBox(msg);
                            grid.Focus();
                            row.Cells[this.clm_Quantity.Name].Selected = true;
                            return false;
                        }

                        if (row.Cells[this.clm_UnitPrice.Name].Value == null)
                        {
                            msg = string.Format("{0}の{1}行目が入力されていません", clm_UnitPrice.HeaderText, i + 1);
                            ShowDefaultErrorMessageBox(msg);
                            grid.Focus();
                            row.Cells[this.clm_UnitPrice.Name].Selected = true;
                            return false;
                        }

                        // When rbt_Real is checked, every row must have an instruction number.
                        // This is tested after the per-row existence check above.
                        if (this.rbt_Real.Checked && string.IsNullOrEmpty((string)row.Cells[this.clm_InstructionsNumber.Name].Value))
                        {                            
                            msg = string.Format("{0}の{1}行目が入力されていません\n原価登録時には指示書番号の入力が必須です", clm_InstructionsNumber.HeaderText, i + 1);
                            ShowDefaultErrorMessageBox(msg);
                            grid.Focus();
                            row.Cells[this.clm_InstructionsNumber.Name].Selected = true;
                            return false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception during validation is shown to the user and counted as a failed
                // check, so registration does not go ahead.
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
            finally
            {
                if (db != null)
                    db.Disconnect();
            }

            // Reached only when every header and row check has passed.
            return true;
        }

        /// <summary>
        /// Errorメッセージ表示処理
        /// </summary>
        /// <param name="msg">表示メッセージ</param>
        private void ShowDefaultErrorMessageBox(string msg)
        {
            // Shared error box for all validation messages, with the product name as its caption.
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// 引数の明細を明細グリッドに表示する
        /// </summary>
        /// <param name="data">明細データ</param>
        private void setGridData(SalesInputData data)
        {
            // Rows.Add places the new row before the trailing new-entry row, so the added row is
            // at Count - 2. For example, with three detail rows plus the new-entry row the count
            // is 4; after Add it is 5, and the added row has index 3.
            grid.Rows.Add();
            int rowIdx = grid.Rows.Count - 2;
            DataGridViewRow addedRow = grid.Rows[rowIdx];
            // Sets the detail combo value for this row. setGridClmDetail may add a provisional
            // entry to the combo's table when the text is not already in it.
            this.setGridClmDetail(data.MoreContent, rowIdx);
            addedRow.Cells[clm_InstructionsNumber.Name].Value = data.InstructionsNo;
            addedRow.Cells[clm_ModelName.Name].Value = data.ModelName;
            addedRow.Cells[clm_Quantity.Name].Value = data.Quantity;
            // A unit of 0 leaves the unit cell empty.
            if (data.Unit != 0)
            {
                addedRow.Cells[clm_Unit.Name].Value = data.Unit;
            }

            double? unitPrice;
            // When tax method "1" is selected, UnitPriceTax is shown. With any other method, or
            // with nothing selected, UnitPrice is used.
            if (this.cmb_TaxationMethod.SelectedItem != null && this.cmb_TaxationMethod.SelectedItem.Id.Equals("1"))
            {
                unitPrice = data.UnitPriceTax;
            }
            else
            {
                unitPrice = data.UnitPrice;
            }
            addedRow.Cells[clm_UnitPrice.Name].Value = unitPrice;
            // The amount is the chosen price times the quantity, for example 1500 × 3 = 4500.
            // Because the price is nullable, a null price gives a null amount.
            addedRow.Cells[clm_Amount.Name].Value = unitPrice * data.Quantity;
            addedRow.Cells[clm_Remarks.Name].Value = data.Remarks;            
            addedRow.HeaderCell.ContextMenuStrip = cms_gridMenu;
            // Moves the current cell to the first column of the row just added.
            grid.CurrentCell = grid.Rows[rowIdx].Cells[0];
        }

        /// <summary>
        /// 引数のリストを明細グリッドに表示する
        /// </summary>
        /// <param name="data">明細データ</param>
        private void setPasteGridData(SalesInputData data)
        {
            DataGridViewRow addedRow = new DataGridViewRow();

            // Inserts a row at the current row's index, which pushes the current row and
            // everything below it down by one. If there is no current row this throws, and
            // tsm_Paste_Click reports the error.
            int rowIdx = grid.CurrentRow.Index;
            grid.Rows.Insert(rowIdx, 1);
            addedRow = grid.Rows[rowIdx];
            addedRow.Cells[clm_InstructionsNumber.Name].Value = data.InstructionsNo;
            this.setGridClmDetail(data.MoreContent, rowIdx);
            addedRow.Cells[clm_ModelName.Name].Value = data.ModelName;
            addedRow.Cells[clm_Quantity.Name].Value = data.Quantity;
            if (data.Unit != 0)
            {
                addedRow.Cells[clm_Unit.Name].Value = data.Unit;
            }
            // Unlike setGridData, the stored UnitPrice and Amount are copied as they are, with no
            // choice by tax method and no recalculation.
            addedRow.Cells[clm_UnitPrice.Name].Value = data.UnitPrice;
            addedRow.Cells[clm_Amount.Name].Value = data.Amount;
            addedRow.Cells[clm_Remarks.Name].Value = data.Remarks;

            grid.CurrentCell = grid.Rows[rowIdx].Cells[0];
            // The pasted data takes the slip number of this form. A further deep copy of it is
            // inserted into _SalesListDatas at the same index as the grid row, so the list and the
            // grid stay aligned before setUnitPrice recalculates.
            data.SlipNum = this._SlipNum;

            //入力データ用の配列にも挿入を行う
            this._SalesListDatas.Insert(rowIdx, data.DeepCopy());
            //状況表示制御
            setGridmenu(rowIdx);
            //消費税計算付き
            this.setUnitPrice();
        }

        /// <summary>
        /// 明細メニュー「コピー」クリック時処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void tsm_Copy_Click(object sender, EventArgs e)
        {
            // 新規行には明細データが無いため、コピーしない
            if (grid.CurrentRow != null && grid.CurrentRow.Index < this._SalesListDatas.Count)
            {
                // Stores a reference to the list item, not a copy. Each paste deep-copies it, so
                // every pasted row gets its own object.
                this._copySalesInputData = this._SalesListDatas[grid.CurrentRow.Index];
            }
        }

        /// <summary>
        /// 明細メニュー「貼り付け」クリック時処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void tsm_Paste_Click(object sender, EventArgs e)
        {
            try
            {
                if (this._copySalesInputData != null)
                {
                    // 編集中のセルを先に確定し、明細データとグリッドの行の並びを揃えておく
                    grid.EndEdit();
                    // The data is copied again inside setPasteGridData, so the grid row, the list
                    // item and the copy source never share one instance.
                    this.setPasteGridData(this._copySalesInputData.DeepCopy());
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// テスト用サンプルデータ生成
        /// </summary>
        /// <returns>テスト用サンプル明細データ</returns>
        private SalesInputData sample()
        {
            // Builds one fixed detail line whose amount matches its unit price times its quantity
            // (150000 × 1).
            SalesInputData data = new SalesInputData();
            data.SlipNum = this._SlipNum;
            data.ModelName = "携帯カメラ用レンズ";
            data.Quantity = 1;
            data.Unit = 1;
            data.UnitPrice = 150000f;
            data.Amount = 150000;
            data.Remarks = "備考テスト";
            return data;
        }

        /// <summary>
        /// キャンセルボタンクリック時処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btn_Cancel_Click(object sender, EventArgs e)
        {
            // Closes without setting _isClose; only the registration path sets that flag before
            // closing.
            Close();
        }

        /// <summary>
        /// 登録ボタンクリック時処理
        /// 入力チェック後、伝票を新しい伝票番号で登録し、納品書を出力して画面を閉じる
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btn_Entry_Click(object sender, EventArgs e)
        {
            // Nothing is written to the database unless every input check passes.
            if (!this.checkEntryData())
            {
                return;
            }

            DBAccess db = null;
            try
            {
                db = new DBAccess(CommonClassLib.Globals.InitParam);
                db.Connect();
                // A single transaction covers the slip numbering, the header insert, the detail
                // inserts and the billing lookup, so any failure among them rolls back all of
                // them.
                db.Transaction();

                //伝票番号の採番
                int slipNum = db.Select売上管理テーブルFor伝票番NextVal();

                //売上管理テーブル（値引・為替レートは setUnitPrice・setRate と同じく読めない値を 0・なしとする）
                int.TryParse(this.tbx_Discount.Text, out int discount);
                // The exchange rate is stored only when rbn_Dol is checked and tbx_Rate parses;
                // otherwise it stays null. An unparseable discount is left at 0 by TryParse.
                double? rate = null;
                if (this.rbn_Dol.Checked && double.TryParse(this.tbx_Rate.Text, out double dolRate))
                {
                    rate = dolRate;
                }
                // Instruction numbers and estimate numbers are written as comma lists built by
                // joinLines. The customer is taken from _Code while the other combos use Id, and
                // the radio buttons are stored as 1 or 0.
                db.Insert売上管理テーブル(slipNum, this.joinLines(this.lbx_InstructionsNumber.Text),
                    int.Parse(this.cmb_CustomerName.SelectedItem._Code), int.Parse(this.cmb_Sales.SelectedItem.Id),
                    this.dtp_DocumentDate.Value.Value, this.dtp_BillingDate.Value.Value, this.dtp_DatePayment.Value.Value,
                    this.cmb_TaxCategory.SelectedItem.Id, 0, 0, CommonProcessLib.Types.LoginUserData.StaffData.社員ID,
                    int.Parse(this.cmb_Billing.SelectedItem.Id), this.txb_Memo.Text, this.joinLines(this.tbx_EstimateNum.Text),
                    int.Parse(this.cmb_TaxationMethod.SelectedItem.Id), discount, this.rbn_Dol.Checked ? 1 : 0, rate,
                    this.rbt_Real.Checked ? 1 : 0, this.rbt_Send.Checked ? 1 : 0);

                //売上明細テーブル（詳細番号は1から）
                for (int i = 0; i < this._SalesListDatas.Count; i++)
                {
                    // Detail numbers start at 1 and follow the order of _SalesListDatas, so the
                    // first list item becomes detail 1.
                    SalesInputData data = this._SalesListDatas[i];
                    db.Insert売上明細テーブル(slipNum, i + 1, data.ModelName, data.MoreContent, (int)data.Quantity, data.Unit,
                        (double)data.UnitPrice, data.Remarks, data.InstructionsNo, null, (double)data.UnitPriceTax, data.UnitPriceDol);
                }

                //納品書の送付先
                DataRow billingRow = db.Select請求先マスターFor請求先no(int.Parse(this.cmb_Billing.SelectedItem.Id))[0];
                // The billing address is cached here because printingInvoice runs after the
                // connection has been closed.
                this._billingMasterData = new DatType.MasterCustomerReg.BillingMasterData();
                this._billingMasterData.PostCode = billingRow["郵便番号"].ToString();
                this._billingMasterData.Address1 = billingRow["住所1"].ToString();
                this._billingMasterData.Address2 = billingRow["住所2"].ToString();

                // The slip number is stored in the form only after the commit. printingInvoice
                // reads tbx_SlipNum for the file name and the slip number cell.
                db.Commit();
                this._SlipNum = slipNum;
                this.tbx_SlipNum.Text = slipNum.ToString();
            }
            catch (Exception ex)
            {
                // Rolls back only when a transaction is open. After showing the message the method
                // returns, so nothing is printed and the form stays open.
                if (db != null && db.isTransaction())
                {
                    db.Rollback();
                }
                this.ShowDefaultErrorMessageBox(ex.Message);
                return;
            }
            finally
            {
                // The connection is closed whether the commit succeeds or fails.
                if (db != null)
                {
                    db.Disconnect();
                }
            }

            //納品書出力
            this.printingInvoice();

            // Reached only after a successful commit. printingInvoice catches its own errors, so
            // the form closes even when printing fails.
            this._isClose = true;
            this.Close();
        }

        /// <summary>
        /// 複数行の番号をカンマ区切りにする（例 "A1\r\nA2\r\n" は "A1,A2"）
        /// </summary>
        /// <param name="text">1行に1つの番号</param>
        /// <returns>カンマ区切りの番号</returns>
        private string joinLines(string text)
        {
            // Splitting on both CR and LF with RemoveEmptyEntries drops blank lines and the empty
            // pieces between "\r\n", so "A1\r\n\r\nB2" becomes "A1,B2" and empty text becomes an
            // empty string.
            return string.Join(",", text.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries));
        }

        /// <summary>
        /// グリッド行追加時、状況表示を追加する
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void grid_RowsAdded(object sender, DataGridViewRowsAddedEventArgs e)
        {
            // After each addition the last row, which is the new-entry row, gets the row menu.
            // Rows inserted by paste are handled by setGridmenu(rowIdx).
            try
            {
                //状況表示制御
                setGridmenu();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);

            }
        }

        /// <summary>
        /// 指定行に明細メニューを設定する
        /// </summary>
        /// <param name="rowIdx">対象行</param>
        private void setGridmenu(int rowIdx)
        {
            // The index must point to an existing grid row.
            DataGridViewRow addedRow = grid.Rows[rowIdx];

            //明細メニュー
            addedRow.HeaderCell.ContextMenuStrip = cms_gridMenu;
        }

        /// <summary>
        /// 最終行に明細メニューを設定する
        /// </summary>
        private void setGridmenu()
        {
            // Count - 1 is the last row; while the grid keeps a new-entry row, that is the row
            // this sets.
            int rowIdx = grid.Rows.Count - 1;

            //明細メニュー
            DataGridViewRow addedRow = grid.Rows[rowIdx];
            addedRow.HeaderCell.ContextMenuStrip = cms_gridMenu;
        }

        /// <summary>
        /// 請求書印刷処理
        /// </summary>
        private void printingInvoice()
        {
            // Copies a template to a network or local folder and opens the copy. It then fills the
            // address block, the header cells and the detail lines, starting a new sheet whenever
            // a page is full. After that come the discount, the tax and the totals. Finally it
            // protects every sheet, saves the book and leaves it visible.
            string templateFilePath = string.Empty;
            CultureInfo culture = null;

            // The document date gives a four-digit year followed by a two-digit month and day, and
            // this text is used in the output file name.
            string targetDateString = this.dtp_DocumentDate.Value.Value.ToString("yyyyMMdd");
            string outputFileName = string.Empty;
            string sendType = string.Empty;
            // The send type and the bill flag become the last two parts of the file name.
            if (this.rbt_Real.Checked)
            {
                sendType = "原価登録";
            }
            else
            {
                sendType = "お客様登録";
            }
            string billFlag = string.Empty;
            if (this.rbt_Send.Checked)
            {
                billFlag = "◯";
            }
            else
            {
                billFlag = "×";
            }

            // With rbn_En the EN template and EnCultureInfo are used and the name has no suffix.
            // Otherwise the DOL template and culture are used and the name ends with "English". In
            // both cases the name has the form slip_billing_date_sendType_flag.xls.
            if (this.rbn_En.Checked)
            {                                                
                templateFilePath = DELIVERY_EN_FileTemplateName;

                culture = CommonConstantClass.EnCultureInfo;
                outputFileName = string.Format("{0}_{1}_{2}_{3}_{4}.xls"
                    , this.tbx_SlipNum.Text, this.cmb_Billing.SelectedItem.Name, targetDateString, sendType, billFlag);
            }
            else
            {                
                templateFilePath = DELIVERY_DOL_FileTemplateName;

                culture = CommonConstantClass.DolCultureInfo;
                outputFileName = string.Format("{0}_{1}_{2}_{3}_{4}English.xls"
                    , this.tbx_SlipNum.Text, this.cmb_Billing.SelectedItem.Name, targetDateString, sendType, billFlag);
            }

            // The template is read from the SalesInputExcel folder under the working directory.
            string localFilePath = Directory.GetCurrentDirectory() + "\\SalesInputExcel\\" + templateFilePath;

            DateTime targetDate = this.dtp_DocumentDate.Value.Value;
            int targetYear = targetDate.Year;
            int targetMonth = targetDate.Month;

            //ネットワーク移転後
            string netFilePath =
                CommonClassLib.Globals.InitParam.NAS.GeneralAffairsPath;
            // ManagerFormatPath is filled with getTargetDateYear of the document date, then the
            // year, then the month, and the result is appended to the general affairs root.
            netFilePath += string.Format(CommonClassLib.Globals.InitParam.NAS.ManagerFormatPath, CommonConstantClass.getTargetDateYear(targetDate), targetYear, targetMonth);

            //ネットワークフォルダが存在する場合
            if (Directory.Exists(CommonClassLib.Globals.InitParam.NAS.GeneralAffairsPath))
            {
                // CreateDirectory builds any missing folders and does nothing when they already
                // exist.
                Directory.CreateDirectory(netFilePath);
                netFilePath += string.Format("{0}{1}", "\\", outputFileName);
            }
            //存在しない場合、ローカルに保存する
            else
            {
                // Fallback when the network root is missing: the target path is the working
                // directory followed directly by LOCAL_DIRECTORY_SLIP_PATH and the file name, and
                // that same folder is created at 527. The message is shown as an error, but
                // printing carries on.
                string currentDirectory = Directory.GetCurrentDirectory();//現在のディレクトリを取得
                string netLocalFilePath = string.Format("{0}{1}", CommonConstantClass.LOCAL_DIRECTORY_SLIP_PATH, outputFileName);//保存用ローカルパス   
                string localDirectoryPath = string.Format(@"{0}\{1}", currentDirectory, CommonConstantClass.LOCAL_DIRECTORY_SLIP_PATH);//ローカルディレクトリ
                string finalLocalFilePath = currentDirectory + netLocalFilePath;//ローカルの最終パスを保存する
                string msg = 
                    CommonClassLib.Globals.InitParam.NAS.GeneralAffairsPath + "は存在しません\nファイル"
                    + Environment.NewLine + outputFileName
                    + "は" + localDirectoryPath
                    + "に出力しています";
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                Directory.CreateDirectory(currentDirectory + CommonConstantClass.LOCAL_DIRECTORY_SLIP_PATH);                 

                netFilePath = finalLocalFilePath;
            }  

            // Overwriting is allowed, so printing the same name again replaces the earlier file.
            // All workbook edits below are made on this copy, never on the template.
            File.Copy(localFilePath, netFilePath, true);

            //エクセルオブジェクト
            CommonProcessLib.ExcelOutput.ExcelObject excelObject = null;

            try
            {
                excelObject = new CommonProcessLib.ExcelOutput.ExcelObject(false, false, netFilePath);

                int rowCnt = grid.Rows.Count;

                // The grid's trailing new-entry row is not printed, so rowCnt counts only detail
                // rows.
                rowCnt--;//New行の一行削除

                int printingCnt = 0;
                // printingRowPos is the first line row of the current sheet, and printingCnt is
                // the offset within that sheet.
                int printingRowPos = this.InvoicePrintingStartRow;

                //何枚目のシートか
                int sheetCnt = 0;

                // Tracks the next free row of the address block, so the addressee name always
                // follows the last address line written.
                int wordingRowIndex = 0;

                //送付先
                if (this.rbn_En.Checked)//日本語
                {
                    // With rbn_En the layout is postcode on row 2, Address1 on row 3, and Address2
                    // on row 4 when present. Otherwise it is Address1 on row 2, then Address2 if
                    // any, then the postcode with a leading apostrophe so Excel keeps it as text.
                    // Without Address2 both layouts put the addressee on row 4; with Address2, on
                    // row 5.
                    excelObject.SetTextForRange(this.AddressCol, 2, this.AddressCol, 2, _billingMasterData.PostCode);
                    excelObject.SetTextForRange(this.AddressCol, 3, this.AddressCol, 3, _billingMasterData.Address1);
                    wordingRowIndex = 4;
                    if (!string.IsNullOrEmpty(_billingMasterData.Address2))
                    {
                        excelObject.SetTextForRange(this.AddressCol, wordingRowIndex, this.AddressCol, wordingRowIndex, _billingMasterData.Address2);
                        wordingRowIndex++;
                    }
                }
                else//英語
                {                     
                    excelObject.SetTextForRange(this.AddressCol, 2, this.AddressCol, 2, _billingMasterData.Address1);
                    wordingRowIndex = 3;
                    if (!string.IsNullOrEmpty(_billingMasterData.Address2))
                    {
                        excelObject.SetTextForRange(this.AddressCol, wordingRowIndex, this.AddressCol, wordingRowIndex, _billingMasterData.Address2);
                        wordingRowIndex++;
                    }
                    string postCodeText = string.Format("'{0}", _billingMasterData.PostCode);
                    excelObject.SetTextForRange(this.AddressCol, wordingRowIndex, this.AddressCol, wordingRowIndex, postCodeText);
                    wordingRowIndex++;
                }
                string addresseeName = this.cmb_Billing.SelectedItem.Name;
                string titleName = string.Empty;
                addresseeName = CommonProcessLib.CommonConstantClass.changeCompanyAcronym(addresseeName);
                if (this.rbn_En.Checked)
                {
                    titleName = this._MasterCustomerRegData.Title;
                }

                // The title is added only for rbn_En. Otherwise the format still appends a space
                // after the name.
                addresseeName = string.Format("{0} {1}", addresseeName, titleName);
                excelObject.SetTextForRange(this.AddressCol, wordingRowIndex, this.AddressCol, wordingRowIndex, addresseeName);

                //納品日（請求日付）
                excelObject.SetTextForRange(this.DateCol, 5, this.DateCol, 5, dtp_DocumentDate.Value.Value.ToString("yyyy/MM/dd"));
                //顧客コード
                excelObject.SetTextForRange(this.CustomerCodeCol, 5, this.CustomerCodeCol, 5, this.tbx_CustomerCode.Text);
                //営業担当
                excelObject.SetTextForRange(this.SalesCol, 5, this.SalesCol, 5, this.cmb_Sales.Text);
                //伝票No
                excelObject.SetTextForRange(this.SlipNumCol, 5, this.SlipNumCol, 5, this.tbx_SlipNum.Text);

                DataGridViewComboBoxColumn col = (DataGridViewComboBoxColumn)this.grid.Columns[clm_Detail.Name];
                DataTable temp = (DataTable)col.DataSource;

                // Page breaks, traced with RowMax1st 18 and RowMax2nd 24. i = 0 takes the else
                // branch and names sheet "1". At i = 18 sheet 2 is copied. With sheetCnt 2 the
                // divisor becomes 24 × 1 + 18 = 42, so sheet 3 starts at i = 42. With sheetCnt 3
                // it becomes 66, and so on. Each new sheet resets printingCnt and continues from
                // InvoicePrintingStartRow2nd.
                for (int i = 0; i < rowCnt; i++)
                {
                    if ((i != 0 && i % (this.RowMax2nd * (sheetCnt - 1) + this.RowMax1st) == 0) || i == this.RowMax1st)
                    {
                        //シートのコピー
                        sheetCnt++;
                        // Calls ExcelSheetCopy with the new sheet count, then names the sheet
                        // after that count.
                        excelObject.ExcelSheetCopy(sheetCnt);
                        excelObject.SetSheetName(sheetCnt.ToString());
                        printingCnt = 0;
                        printingRowPos = this.InvoicePrintingStartRow2nd;

                    }
                    else if (i == 0 && i % this.RowMax1st == 0)
                    {
                        sheetCnt++;
                        excelObject.SetSheetName(sheetCnt.ToString());

                    }

                    // Grid rows are printed by index, so printing uses the grid's current order
                    // and cell values, not _SalesListDatas.
                    DataGridViewRow printRow = this.grid.Rows[i];

                    //品名
                    if (printRow.Cells[this.clm_ModelName.Name].Value != null)
                    {
                        string detailedWord = string.Empty;
                        detailedWord = printRow.Cells[this.clm_ModelName.Name].Value.ToString();
                        excelObject.SetTextForRange(this.InvoicePrintingModelNamePosX, printingRowPos + printingCnt, this.InvoicePrintingModelNamePosX, printingRowPos + printingCnt, detailedWord);
                    }

                    //数量
                    if (printRow.Cells[this.clm_Quantity.Name].Value != null)
                    {
                        excelObject.SetTextForRange(this.InvoicePrintingQuantityPosX, printingRowPos + printingCnt, this.InvoicePrintingQuantityPosX, printingRowPos + printingCnt, printRow.Cells[this.clm_Quantity.Name].Value.ToString());
                    }
                    //単位
                    if (printRow.Cells[this.clm_Unit.Name].Value != null)
                    {
                        int unit = 0;
                        // The unit is written only when its value parses as an int and is not the
                        // blank code. The cell's FormattedValue, its display text, is written
                        // rather than the stored number.
                        if (int.TryParse(printRow.Cells[this.clm_Unit.Name].Value.ToString(), out unit) && !printRow.Cells[this.clm_Unit.Name].Value.ToString().Equals(CommonConstantClass._BlankCode))
                        {
                            excelObject.SetTextForRange(this.InvoicePrintingUnitX, printingRowPos + printingCnt, this.InvoicePrintingUnitX, printingRowPos + printingCnt, printRow.Cells[this.clm_Unit.Name].FormattedValue.ToString());
                        }
                    }

                    if (printRow.Cells[this.clm_UnitPrice.Name].Value != null)
                    {
                        // The unit price is formatted as currency with two decimals in the
                        // selected culture, then passed through ReplaceComma.
                        double unitPrice = double.Parse(printRow.Cells[this.clm_UnitPrice.Name].Value.ToString());
                        string unitPriceString = CommonConstantClass.ReplaceComma(unitPrice.ToString("C2", culture));
                        excelObject.SetTextForRange(this.InvoicePrintingUnitPriceX, printingRowPos + printingCnt, this.InvoicePrintingUnitPriceX, printingRowPos + printingCnt, unitPriceString);

                    }

                    if (printRow.Cells[this.clm_Amount.Name].Value != null)
                    {
                        string amountText = string.Empty;
                        // With rbn_En the amount is parsed as a long and printed with no decimals;
                        // otherwise it is parsed as a double and printed with two decimals.
                        if (this.rbn_En.Checked)
                        {
                            long amount = long.Parse(printRow.Cells[this.clm_Amount.Name].Value.ToString());
                            amountText = CommonConstantClass.ReplaceComma(amount.ToString("C0", culture));
                        }
                        else
                        {
                            double amount = double.Parse(printRow.Cells[this.clm_Amount.Name].Value.ToString());
                            amountText = CommonConstantClass.ReplaceComma(amount.ToString("C2", culture));
                        }
                        excelObject.SetTextForRange(this.InvoicePrintingAmountX, printingRowPos + printingCnt, this.InvoicePrintingAmountX, printingRowPos + printingCnt, amountText);

                    }

                    if (printRow.Cells[this.clm_Remarks.Name].Value != null)
                    {
                        excelObject.SetTextForRange(this.InvoicePrintingRemarksX, printingRowPos + printingCnt, this.InvoicePrintingRemarksX, printingRowPos + printingCnt, printRow.Cells[this.clm_Remarks.Name].Value.ToString());
                    }
                    printingCnt++;
                }

                //値引出力
                string discountValue = this.tbx_Discount.Text;
                if (!string.IsNullOrEmpty(discountValue))
                {
                    // int.Parse throws on non-numeric text, and the catch at the end then shows
                    // the message and closes the book. A discount of 5000 is printed as a negative
                    // 5000 in currency format.
                    long discountAmount = int.Parse(discountValue);
                    if (discountAmount != 0)
                    {
                       
                        discountAmount *= -1;
                        // With fewer detail lines than fit on the first sheet, the discount goes
                        // on that sheet's discount row. Otherwise it goes on DiscountRow2nd. For
                        // example, with 20 lines, (20 - 18) % 24 = 2, so no extra sheet is added.
                        if (rowCnt < this.RowMax1st)
                        {
                            excelObject.SetTextForRange(this.InvoicePrintingModelNamePosX, this.DiscountRow1st, this.InvoicePrintingModelNamePosX, this.DiscountRow1st, "出精値引き");
                            discountValue = CommonConstantClass.ReplaceComma(discountAmount.ToString("C0", culture));
                            excelObject.SetTextForRange(this.InvoicePrintingAmountX, this.DiscountRow1st, this.InvoicePrintingAmountX, this.DiscountRow1st, discountValue);
                        }
                        else
                        {
                            // The discount row is the last line row of a page. When the details fill
                            // the last sheet (18 lines, 18 + 24, 18 + 48, ...), one more sheet is
                            // copied to hold the discount, and the totals go to that sheet too.
                            if ((rowCnt - this.RowMax1st) % this.RowMax2nd == 0)
                            {
                                //シートのコピー
                                sheetCnt++;
                                excelObject.ExcelSheetCopy(sheetCnt);
                                excelObject.SetSheetName(sheetCnt.ToString());
                                // Moving printingRowPos off the first-sheet start row also sends
                                // the totals below to the second-sheet rows.
                                printingRowPos = this.InvoicePrintingStartRow2nd;
                            }
                            excelObject.SetTextForRange(this.InvoicePrintingModelNamePosX, this.DiscountRow2nd, this.InvoicePrintingModelNamePosX, this.DiscountRow2nd, "出精値引き");
                            discountValue = CommonConstantClass.ReplaceComma(discountAmount.ToString("C0", culture));
                            excelObject.SetTextForRange(this.InvoicePrintingAmountX, this.DiscountRow2nd, this.InvoicePrintingAmountX, this.DiscountRow2nd, discountValue);
                        }
                    }
                }

                // For methods other than "3" and "2", tax category "3" prints a dash for the tax.
                // Any other category takes the tax from txb_Amount_Hidde, and the subtotal from
                // tbx_TotalTax.
                string consumptionTaxValue = string.Empty;
                string netSubtotalValue = string.Empty;
                // Tax method "3" and tax method "2" print a dash for the tax. Method "2" also
                // prints a dash for the subtotal.
                if (this.cmb_TaxationMethod.SelectedItem.Id.Equals("3"))//非課税
                {
                    consumptionTaxValue = "－";
                    netSubtotalValue = tbx_TotalTax.Text;
                }
                else if (this.cmb_TaxationMethod.SelectedItem.Id.Equals("2"))//税込
                {
                    consumptionTaxValue = "－";
                    netSubtotalValue = "－";
                }
                else
                {
                    if (this.cmb_TaxCategory.SelectedItem.Id.Equals("3"))//非課税
                    {
                        consumptionTaxValue = "－";
                        netSubtotalValue = tbx_TotalTax.Text;
                    }
                    else
                    {
                        consumptionTaxValue = txb_Amount_Hidde.Text;
                        netSubtotalValue = tbx_TotalTax.Text;
                    }
                }

                // This is where the tax note is written. It is set only in the rbn_En branches
                // below and otherwise stays at 0, 0.
                int anotherTableAppendAddrX = 0;
                int anotherTableAppendAddrY = 0;

                //1枚目に出力
                if (printingRowPos == this.InvoicePrintingStartRow)
                {
                    // If printingRowPos is still the first-sheet start row, no second sheet was
                    // begun, either by the line loop or for the discount. The totals then go on
                    // TotalRow1st; otherwise they go on TotalRow2nd.
                    string wordingText = string.Empty;
                    // The subtotal, tax and memo are printed only for rbn_En; the grand total is
                    // printed in both cases.
                    if (this.rbn_En.Checked)
                    {
                        wordingText = CommonConstantClass.ReplaceComma(netSubtotalValue);
                        excelObject.SetTextForRange(this.TotalTaxCol, this.TotalRow1st, this.TotalTaxCol, this.TotalRow1st, wordingText);

                        wordingText = CommonConstantClass.ReplaceComma(consumptionTaxValue);
                        excelObject.SetTextForRange(this.AmountCol, this.TotalRow1st, this.AmountCol, this.TotalRow1st, wordingText);

                        excelObject.SetTextForRange(this.AbstractCol, this.TotalRow1st, this.AbstractCol, this.TotalRow1st, txb_Memo.Text);
                        
                        anotherTableAppendAddrX = this.taxWordingColIndex;
                        anotherTableAppendAddrY = this.taxWording1stRowIndex;
                    }

                    //合計
                    if (this.tbx_TotalAmount.Text.Equals("-"))
                    {
                        // When the total amount box shows "-", the text of tbx_TotalTax is printed
                        // as the total instead.
                        wordingText = CommonConstantClass.ReplaceComma(this.tbx_TotalTax.Text);
                    }
                    else
                    {
                        wordingText = CommonConstantClass.ReplaceComma(this.tbx_TotalAmount.Text);
                    }
                    excelObject.SetTextForRange(this.TotalAmountCol, this.TotalRow1st, this.TotalAmountCol, this.TotalRow1st, wordingText);
                }
                else//2枚目以降に出力
                {
                    // Same cells as the first-sheet branch, written on the second-sheet total row
                    // of the last sheet.
                    string wordingText = string.Empty;
                    if (this.rbn_En.Checked)
                    {
                        wordingText = CommonConstantClass.ReplaceComma(netSubtotalValue);
                        excelObject.SetTextForRange(this.TotalTaxCol, this.TotalRow2nd, this.TotalTaxCol, this.TotalRow2nd, wordingText);

                        wordingText = CommonConstantClass.ReplaceComma(consumptionTaxValue);
                        excelObject.SetTextForRange(this.AmountCol, this.TotalRow2nd, this.AmountCol, this.TotalRow2nd, wordingText);
                        excelObject.SetTextForRange(this.AbstractCol, this.TotalRow2nd, this.AbstractCol, this.TotalRow2nd, txb_Memo.Text);
                        anotherTableAppendAddrX = this.taxWordingColIndex;
                        anotherTableAppendAddrY = this.taxWording2ndRowIndex;
                    }
                    //合計
                    if (this.tbx_TotalAmount.Text.Equals("-"))
                    {
                        wordingText = CommonConstantClass.ReplaceComma(this.tbx_TotalTax.Text);
                    }
                    else
                    {
                        wordingText = CommonConstantClass.ReplaceComma(this.tbx_TotalAmount.Text);
                    }
                    excelObject.SetTextForRange(this.TotalAmountCol, this.TotalRow2nd, this.TotalAmountCol, this.TotalRow2nd, wordingText);
                }
                //円建てで税込の場合のみ、下に「※本納品書は税込表記になります」
                if (this.cmb_TaxationMethod.SelectedItem.Id.Equals("2") && this.rbn_En.Checked)
                {
                    // Written only for tax method "2" with rbn_En, at the tax note position chosen
                    // above for the sheet that holds the totals.
                    string taxNote = "※本納品書は税込表記になります";
                    excelObject.SetTextForRange(anotherTableAppendAddrX, anotherTableAppendAddrY,
                        anotherTableAppendAddrX, anotherTableAppendAddrY, taxNote);
                }

                //使用されていないシートの削除
                excelObject.DeleteSheet("納品書テンプレート (2)");

                //シートの数を取得する
                int sheetCount = excelObject.getSheetCount();
                // Sheets are numbered from 1, and each one gets setSheetProtection called with an
                // empty string.
                for (int i = 0; i < sheetCount; i++)
                {
                    excelObject.ActivateSheet(i + 1);
                    excelObject.setSheetProtection(string.Empty);
                }
                //保存する
                excelObject.ExcelSave();

                // The book is left open and visible on its first sheet for the user; only the COM
                // object is released in finally.
                excelObject.ActivateSheet(1);
                excelObject.Visible(true);
            }
            catch (Exception ex)
            {
                // On failure the book is closed before the message is shown. The copied file stays
                // in the target folder.
                if (excelObject != null)
                {                    
                    excelObject.CloseBook();
                }
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                if (excelObject != null)
                {                    
                    excelObject.Release();
                }
            }
        }

        /// <summary>
        /// 数値入力制限
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void grid_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Only the digits 0 to 9 and backspace (character code 8) get through; every other key
            // is dropped by setting Handled.
            if ((e.KeyChar < '0' || e.KeyChar > '9') && e.KeyChar != 8)
            {
                e.Handled = true;
            }
        }
        private void grid_KeyPressDecimal(object sender, KeyPressEventArgs e)
        {
            // Same filter as grid_KeyPress, but it also lets '-' and '.' through. Their position
            // and count are not checked here.
            if ((e.KeyChar < '0' || e.KeyChar > '9') && (e.KeyChar != 8) && (e.KeyChar != '-') && (e.KeyChar != '.'))
            {
                e.Handled = true;
            }
        }
        private void grid_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {

        }

        /// <summary>
        /// 作業指示書一覧のDetailを明細一覧にセットする
        /// </summary>
        /// <param name="DetailValue">Detail名前入力文章</param>
        /// <param name="RowIndex">行数</param>
        private void setGridClmDetail(string DetailValue, int RowIndex)
        {
            // Empty detail text leaves the row's detail cell unchanged.
            if (string.IsNullOrEmpty(DetailValue))
            {
                return;
            }
            DataGridViewComboBoxColumn detailColumn = (DataGridViewComboBoxColumn)this.grid.Columns[this.clm_Detail.Name];
            DataGridViewComboBoxColumn detailItems = (DataGridViewComboBoxColumn)this.grid.Columns[this.clm_Detail.Name];
            DataTable detailsTable = (DataTable)detailItems.DataSource;
            int detailDataNum;
            DataRow[] findDatas=null;
            // Non-numeric text is matched against the Display column, and numeric text against
            // Value. In the filter string single quotes are doubled, so A'B is searched as 'A''B'.
            if (!int.TryParse(DetailValue, out detailDataNum))
            {
                string findRow = string.Format("Display ='{0}'", DetailValue.Replace("'", "''"));
                findDatas = detailsTable.Select(findRow);
                if (findDatas == null || findDatas.Length == 0)
                {
                    // When no match exists, a provisional entry is added so that the combo cell
                    // can hold the new value.
                    findDatas = newDataDetailTable(DetailValue, detailsTable);
                }
            }
            else
            {
                string findRow = string.Format("Value ={0}", DetailValue);
                findDatas = detailsTable.Select(findRow);
                if (findDatas == null || findDatas.Length == 0)
                {
                    findDatas = newDataDetailTable(DetailValue, detailsTable);
                }
            }
            DataRow findData = findDatas[0];
            // The cell stores the first match's Value, not its display text, and the combo column
            // shows the matching display text.
            grid[clm_Detail.Name, RowIndex].Value = findData["Value"];
        }

        /// <summary>
        /// 明細区分テーブルに新しいデータを作る
        /// データがない場合登録エラーになる為
        /// </summary>
        /// <param name="DetailValue"></param>
        /// <param name="DetailTable"></param>
        /// <returns></returns>
        private DataRow[] newDataDetailTable(string DetailValue, DataTable DetailTable)
        {
            // Finds the row with the highest Value. The provisional id is one more than that, so a
            // maximum of 12 gives 13.
            DataRow[] findDatas = DetailTable.Select("Value = MAX(Value)");
            int provisionalId = int.Parse(findDatas[0]["Value"].ToString()) + 1;
            // Each provisional id is recorded in _ProvisionalIDList so that the added entries can
            // be told apart from the ones loaded into the table.
            this._ProvisionalIDList.Add(provisionalId);        
            // Rows.Add fills the columns in order, so this puts the text in the first column and
            // the id in the second.
            DetailTable.Rows.Add(DetailValue, provisionalId);
            string findRow = string.Format("Value ={0}", provisionalId);
            // Selects the new row again by its id so the caller gets the same array shape as a
            // normal lookup.
            findDatas = DetailTable.Select(findRow);
            return findDatas;  
        }


        /// <summary>
        /// グリッドのフォーカス移動
        /// 2014.12.10
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void grid_CellEnter(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                DataGridView currentGrid = (DataGridView)sender;
                int colIndex = currentGrid.CurrentCell.ColumnIndex;
                // IME is turned on for every cell entry, then overridden by column: disabled for
                // quantity and unit price, off for the instruction number. Any column not listed
                // keeps it on.
                currentGrid.ImeMode = ImeMode.On;
                if (currentGrid.Columns[colIndex].Name.Equals(clm_Quantity.Name) || currentGrid.Columns[colIndex].Name.Equals(clm_UnitPrice.Name))
                {
                    currentGrid.ImeMode = ImeMode.Disable;
                }
                else if (currentGrid.Columns[colIndex].Name.Equals(clm_InstructionsNumber.Name))
                {
                    currentGrid.ImeMode = ImeMode.Off;
                }
                else if (currentGrid.Columns[colIndex].Name.Equals(clm_Detail.Name))
                {
                    currentGrid.ImeMode = ImeMode.On;
                }
            }
            catch (Exception ex)
            {
                // Any error while switching IME mode is shown to the user and does not stop cell
                // entry.
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }
    }
}
