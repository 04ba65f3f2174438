/*
 * Handles the sales-entry form's detail grid and its header fields for customer, dates, tax and
 * totals. Grid events keep _SalesListDatas index-aligned with grid rows. CellBeginEdit loads the
 * price to be edited, EditingControlShowing attaches key and byte-length filters, CellEndEdit
 * copies the committed cell into the matching SalesInputData, and setUnitPrice recomputes line
 * amounts and form totals from that list. When an instructions-number record is loaded
 * (_isInstructionsNumber), edited values are compared with _instructionsNumberData and changed
 * rows or labels are recoloured. Billing and payment dates come from the cutoff and recovery
 * settings in _MasterCustomerRegData, which customer-code validation loads or clears.
 */
#region namespace宣言
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using CommonClassLib;
using CommonControlsLib.Controls;
using CommonClassLib.Db;
using DatType.SalesInput;
using CommonProcessLib;
using DatType.MasterCustomerReg;
#endregion
namespace SalesInput
{
    /// <summary>
    /// 売上入力画面
    /// </summary>
    public partial class SalesInputForm : Form
    {
        #region gridのメソッド
        /// <summary>
        /// gridのEditingControlShowingのイベント
        /// </summary>
        /// <param name="sender">オブジェクト</param>
        /// <param name="e">データグリット編集イベント</param>
        private void grid_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            // Any exception raised while wiring the editing control is caught and shown in a
            // message box captioned with the product name, so the grid event itself never throws.
            try
            {
                #region
                if (e.Control is DataGridViewTextBoxEditingControl)
                {
                    // 編集中のセル位置を取得
                    DataGridView view = (DataGridView)sender;
                    // The grid reuses one text box editing control across cells. Both KeyPress
                    // handlers are therefore removed first, or a handler attached while editing
                    // one column would still fire in the next column edited with the same control.
                    DataGridViewTextBoxEditingControl tb = (DataGridViewTextBoxEditingControl)e.Control;

                    // 編集中のコントロールからカラム名を取得
                    int columnIndex = view.CurrentCell.ColumnIndex;

                    // 数量・単価の列であれば入力制限を設定する
                    tb.KeyPress -= grid_KeyPress;
                    tb.KeyPress -= grid_KeyPressDecimal;
                    // Quantity cells get grid_KeyPress and unit price cells get
                    // grid_KeyPressDecimal, so at most one key filter is attached. Every other
                    // text column is left with no key filter at all.
                    if (view.Columns[columnIndex].Name.Equals(clm_Quantity.Name) || view.Columns[columnIndex].Name.Equals(clm_UnitPrice.Name))
                    {
                        if (view.Columns[columnIndex].Name.Equals(clm_Quantity.Name))
                        {
                            tb.KeyPress += grid_KeyPress;
                        }
                        else if (view.Columns[columnIndex].Name.Equals(clm_UnitPrice.Name))
                        {
                            tb.KeyPress += grid_KeyPressDecimal;
                        }
                    }
                }
                #endregion
                #region
                // Both text box and combo box editors get EditingControl_TextChanged. Removing the
                // handler before adding it keeps exactly one subscription, however many times the
                // same editing control is shown.
                if (e.Control is DataGridViewTextBoxEditingControl || e.Control is DataGridViewComboBoxEditingControl)
                {
                    grid.EditingControl.TextChanged -= new EventHandler(EditingControl_TextChanged);
                    grid.EditingControl.TextChanged += new EventHandler(EditingControl_TextChanged);
                }
                #endregion
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 編集イベント
        /// </summary>
        /// <param name="sender">オブジェクト</param>
        /// <param name="e">データグリット編集イベント</param>
        private void EditingControl_TextChanged(object sender, EventArgs e)
        {
            #region
            // Acts only when the focused control is a grid text editor. Length is counted in
            // Shift_JIS bytes, not characters, and checked against the cell's MaxInputLength. With
            // MaxInputLength 10, five full-width characters at 2 bytes each make 10 bytes and
            // pass, but a sixth makes 12 and the text is cut back with LeftB.
            if (this.ActiveControl is DataGridViewTextBoxEditingControl)
            {
                var tb = (DataGridViewTextBoxEditingControl)grid.FindForm().ActiveControl;
                var cell = (DataGridViewTextBoxCell)grid.CurrentCell;
                int len = 0;
                len = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(tb.Text);
                if (len > cell.MaxInputLength)
                {
                    tb.Text = tb.Text.LeftB(cell.MaxInputLength);
                    // Assigning Text moves the caret, so it is put back at the end and typing
                    // continues after the shortened text.
                    tb.SelectionStart = tb.TextLength;
                }
            }
            #endregion
        }

        /// <summary>
        /// gridのCellFormatting
        /// </summary>
        /// <param name="sender">オブジェクト</param>
        /// <param name="e">gridのCellFormattingイベント</param>
        private void grid_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Runs for every displayed cell. A value that fails to parse below is reported in the
            // message box instead of being thrown.
            try
            {
                #region

                // Null or empty values are left to the grid's default formatting.
                if (e.Value == null || string.IsNullOrEmpty(e.Value.ToString()))
                {
                    return;
                }
                // Mono はコンボボックス列の値（Value）を表示名にしないため、一覧の表示名にする
                DataRow comboItem = e.Value is string ? null : findComboItem(e.ColumnIndex, "Value", e.Value);
                // Only non-string values are looked up, matched against the Value field of the
                // column's combo list. On a match, the Display text is shown and FormattingApplied
                // stops the grid from formatting it further.
                if (comboItem != null)
                {
                    e.Value = comboItem["Display"];
                    e.FormattingApplied = true;
                    return;
                }
                // Quantity, amount and unit price are turned into numbers so the column's numeric
                // format string can apply. Amount is parsed as an int when rbn_En is checked and
                // as a double otherwise, so in yen mode a stored 12.5 fails the int parse and ends
                // in the message box.
                if (grid.Columns[e.ColumnIndex].Name.Equals(clm_Quantity.Name))
                {
                    e.Value = int.Parse(e.Value.ToString());
                }
                else if (grid.Columns[e.ColumnIndex].Name.Equals(clm_Amount.Name))
                {
                    if (rbn_En.Checked)
                    {
                        e.Value = int.Parse(e.Value.ToString());
                    }
                    else
                    {
                        e.Value = double.Parse(e.Value.ToString());
                    }
                }
                else if (grid.Columns[e.ColumnIndex].Name.Equals(clm_UnitPrice.Name))
                {
                    e.Value = double.Parse(e.Value.ToString());
                }
                #endregion
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// gridのCellEndEdit
        /// </summary>
        /// <param name="sender">オブジェクト</param>
        /// <param name="e">gridのCellEndEditイベント</param>
        private void grid_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            // Copies a committed cell into the SalesInputData at the same index in
            // _SalesListDatas. The list position must match the grid row position for this and for
            // setUnitPrice, which writes back by index.
            try
            {
                #region
                // 総コード件数取得
                int salesListDataCountMax = _SalesListDatas.Count;
                int rowIndex = e.RowIndex;

                // 新規行の場合は処理しない
                // Mono は新規行への最初の入力もこの時点では新規行のまま呼ぶため、行として確定した後に処理する
                if (grid.Rows[e.RowIndex].IsNewRow)
                {
                    // While the edited row is still the new row, the same call is posted with
                    // BeginInvoke to run after the current event. The guard skips it if the row
                    // has since disappeared or is still the new row.
                    this.BeginInvoke((MethodInvoker)delegate
                    {
                        if (e.RowIndex < grid.Rows.Count && !grid.Rows[e.RowIndex].IsNewRow)
                        {
                            grid_CellEndEdit(sender, e);
                        }
                    });
                    return;
                }
                // Mono はコンボボックス列に表示名を値として入れるため、一覧の値（Value）に置き換える
                DataRow comboItem = findComboItem(e.ColumnIndex, "Display", grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value);
                // Display text is replaced by its Value only when the cell holds a string that
                // matches a Display entry. A cell already holding its Value is left untouched.
                if (grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value is string && comboItem != null)
                {
                    grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = comboItem["Value"];
                }
                SalesInputData data;
                // A row index equal to the list count means the first edit of the row just past
                // the list's end. For example, with 3 items, editing row 3 appends a fourth
                // SalesInputData, keeping list and grid aligned.
                if (salesListDataCountMax == rowIndex)
                {
                    data = new SalesInputData();
                    _SalesListDatas.Add(data);
                }
                else
                {
                    data = _SalesListDatas[rowIndex];
                }

                string name = grid.Columns[e.ColumnIndex].Name;
                if (name.Equals(clm_Detail.Name))
                {
                    if (grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value == null)
                    {
                        data.MoreContent = string.Empty;
                    }
                    else
                    {
                        // The detail cell value must parse as an int. The same value is also kept
                        // as text in moreConten for MoreContent.
                        int moreContentNo = int.Parse(grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString());
                        string moreConten = grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();
                        bool isProvisionNo = false;
                        // If the code is one of _ProvisionalIDList, MoreContent becomes that
                        // code's Display text from the combo list and the detail master lookup
                        // uses OtherCode. Otherwise MoreContent keeps the numeric code as text and
                        // the lookup uses the code itself.
                        foreach (int code in _ProvisionalIDList)
                        {
                            if (code == moreContentNo)
                            {
                                DataGridViewComboBoxColumn oColumn = (DataGridViewComboBoxColumn)grid.Columns[clm_Detail.Name];
                                DataTable dt = (DataTable)oColumn.DataSource;
                                string strWhere = string.Format("Value ={0}", moreContentNo);
                                DataRow[] drArray = dt.Select(strWhere);
                                DataRow dr = drArray[0];
                                moreConten = dr["Display"].ToString();
                                isProvisionNo = true;
                                break;
                            }
                        }

                        DataRow row = null;
                        if (!isProvisionNo)
                        {
                            row = _DetailDatas.Find(int.Parse(moreConten));
                        }
                        else
                        {
                            row = _DetailDatas.Find(OtherCode);
                        }
                        // The process fields are filled from the _DetailDatas row found above. If
                        // no row is found, the indexer access throws and the outer catch reports
                        // it.
                        data.ProcessName = row["工程名"].ToString();
                        data.ProcessDetailsNo = int.Parse(row["工程詳細no"].ToString());
                        data.ProcessMoreName = row["工程詳細名"].ToString();
                        data.RevenueItemId = int.Parse(row["売上項目id"].ToString());
                        data.MoreContent = moreConten;

                    }
                    // Every column branch uses the same change marking. The stored value is
                    // compared with the loaded row at the same index, and the whole row is painted
                    // changeColor if they differ or beforeCellColor if they match. Rows beyond the
                    // loaded list return without colouring.
                    if (_isInstructionsNumber)
                    {
                        if (_instructionsNumberData.salesListDatas.Count <= rowIndex)
                        {
                            return;
                        }
                        if (!_instructionsNumberData.salesListDatas[rowIndex].MoreContent.Equals(data.MoreContent))
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = changeColor;
                        }
                        else
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = beforeCellColor;
                        }
                    }
                }
                else if (name.Equals(clm_InstructionsNumber.Name))
                {
                    // A cleared cell stores an empty string, so the Equals comparison below never
                    // sees null on the edited side.
                    if (grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value == null)
                    {
                        data.InstructionsNo = string.Empty;
                    }
                    else
                    {
                        data.InstructionsNo = grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();
                    }
                    if (_isInstructionsNumber)
                    {
                        if (_instructionsNumberData.salesListDatas.Count <= rowIndex)
                        {
                            return;
                        }
                        if (!_instructionsNumberData.salesListDatas[rowIndex].InstructionsNo.Equals(data.InstructionsNo))
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = changeColor;
                        }
                        else
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = beforeCellColor;
                        }
                    }
                }
                else if (name.Equals(clm_ModelName.Name))
                {
                    // A null cell stores an empty string for ModelName, matching how the detail
                    // and remarks columns treat a cleared cell.
                    if (grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value == null)
                    {
                        data.ModelName = string.Empty;
                    }
                    else
                    {
                        data.ModelName = grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();
                    }
                    if (_isInstructionsNumber)
                    {
                        if (_instructionsNumberData.salesListDatas.Count <= rowIndex)
                        {
                            return;
                        }
                        if (!_instructionsNumberData.salesListDatas[rowIndex].ModelName.Equals(data.ModelName))
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = changeColor;
                        }
                        else
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = beforeCellColor;
                        }
                    }
                }
                else if (name.Equals(clm_Quantity.Name))
                {
                    // A cleared quantity stores 0. Any other value must parse as an int, or the
                    // outer catch reports the failure.
                    if (grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value == null)
                    {
                        data.Quantity = 0;
                    }
                    else
                    {
                        data.Quantity = int.Parse(grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString());
                    }
                    if (_isInstructionsNumber)
                    {
                        if (_instructionsNumberData.salesListDatas.Count <= rowIndex)
                        {
                            return;
                        }
                        if (_instructionsNumberData.salesListDatas[rowIndex].Quantity != data.Quantity)
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = changeColor;
                        }
                        else
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = beforeCellColor;
                        }
                    }
                    // Totals are refreshed only after the quantity is stored. In
                    // instructions-number mode, a row beyond the loaded list returns before
                    // reaching this call.
                    setUnitPrice();
                }
                else if (name.Equals(clm_Unit.Name))
                {
                    // Unit stores 0 for a cleared cell and otherwise an int parse of the cell
                    // text.
                    if (grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value == null)
                    {
                        data.Unit = 0;
                    }
                    else
                    {
                        data.Unit = int.Parse(grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString());
                    }
                    if (_isInstructionsNumber)
                    {
                        if (_instructionsNumberData.salesListDatas.Count <= rowIndex)
                        {
                            return;
                        }
                        if (_instructionsNumberData.salesListDatas[rowIndex].Unit != data.Unit)
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = changeColor;
                        }
                        else
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = beforeCellColor;
                        }
                    }
                }
                else if (name.Equals(clm_UnitPrice.Name))
                {
                    // An entered price is a price before the rate.
                    data.UnitPriceDol = null;
                    // An empty price stores 0, blanks the line's amount cell, refreshes totals and
                    // stops, skipping the tax split and the change marking.
                    if (grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value == null || string.IsNullOrEmpty(grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString()))
                    {
                        data.UnitPrice = 0;
                        grid.Rows[e.RowIndex].Cells[clm_Amount.Name].Value = string.Empty;
                        setUnitPrice();
                        return;
                    }
                    // A non-numeric entry is replaced by 0 in both cell and data. The column
                    // format goes back from the N2 set in CellBeginEdit to
                    // clmUnitPriceDefaultCellStyleFormat_EnDouble.
                    if (!double.TryParse(grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString(), out _))
                    {
                        grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = 0;
                        data.UnitPrice = 0;
                        setUnitPrice();
                        grid.Columns[clm_UnitPrice.Name].DefaultCellStyle.Format = clmUnitPriceDefaultCellStyleFormat_EnDouble;
                        return;
                    }
                    double enteredPrice = 0;
                    double.TryParse(grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString(), out enteredPrice);
                    string taxationMethodValue = cmb_TaxationMethod.SelectedItem.Id;
                    // With taxation method "2", the entered price is split rather than marked up.
                    // The entry stays in UnitPriceTax, and UnitPrice is the entry minus
                    // setFraction(entry / 税). If 税 were 20, an entry of 1000 gives haba 50, so
                    // UnitPrice is 950 and UnitPriceTax is 1000.
                    if (taxationMethodValue.Equals("2"))
                    {
                        double haba = enteredPrice / _consumptionTaxTableData.税;
                        int amountData = setFraction(haba);
                        data.UnitPrice = enteredPrice - amountData;
                        data.UnitPriceTax = enteredPrice;
                    }
                    else
                    {
                        // With any other method, the entry is the pre-tax price and UnitPriceTax
                        // is that price multiplied by 消費税.
                        data.UnitPrice = enteredPrice;
                        data.UnitPriceTax = enteredPrice * _consumptionTaxTableData.消費税;
                    }
                    // Unlike the other branches, a row beyond the loaded list does not return
                    // here. setUnitPrice and the format reset below still run for it.
                    if (_isInstructionsNumber && _instructionsNumberData.salesListDatas.Count > rowIndex)
                    {
                        grid.Columns[clm_UnitPrice.Name].DefaultCellStyle.Format = clmUnitPriceDefaultCellStyleFormat_EnDouble;
                        if (_instructionsNumberData.salesListDatas[rowIndex].UnitPrice != data.UnitPrice)
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = changeColor;
                        }
                        else
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = beforeCellColor;
                        }
                    }
                    setUnitPrice();
                    // Restores the display format after CellBeginEdit switched the column to N2
                    // for editing.
                    grid.Columns[clm_UnitPrice.Name].DefaultCellStyle.Format = clmUnitPriceDefaultCellStyleFormat_EnDouble;
                }
                else if (name.Equals(clm_Remarks.Name))
                {
                    // A cleared remarks cell stores an empty string, as with the other text
                    // columns.
                    if (grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value == null)
                    {
                        data.Remarks = string.Empty;
                    }
                    else
                    {
                        data.Remarks = grid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();
                    }
                    if (_isInstructionsNumber)
                    {
                        if (_instructionsNumberData.salesListDatas.Count <= rowIndex)
                        {
                            return;
                        }
                        if (!_instructionsNumberData.salesListDatas[rowIndex].Remarks.Equals(data.Remarks))
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = changeColor;
                        }
                        else
                        {
                            grid.Rows[e.RowIndex].DefaultCellStyle.BackColor = beforeCellColor;
                        }
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// コンボボックス列の一覧（Display, Value）から、field の値が value の行を探す
        /// </summary>
        /// <param name="columnIndex">列</param>
        /// <param name="field">Display または Value</param>
        /// <param name="value">値</param>
        /// <returns>一致した行（コンボボックス列でない、または一致しない場合は null）</returns>
        private DataRow findComboItem(int columnIndex, string field, object value)
        {
            // items is null when the column is not a combo box column or its DataSource is not a
            // DataTable. In both cases, and for a null value, no lookup is made.
            DataTable items = (grid.Columns[columnIndex] as DataGridViewComboBoxColumn)?.DataSource as DataTable;
            if (items == null || value == null)
            {
                return null;
            }
            // Single quotes in the value are doubled before it goes into the DataTable.Select
            // filter. Looking up O'Brien by Display gives the filter Display = 'O''Brien'. The
            // first matching row is returned, or null.
            return items.Select(string.Format("{0} = '{1}'", field, value.ToString().Replace("'", "''"))).FirstOrDefault();
        }

        /// <summary>
        /// grdで入力開始前に値を編集して表示
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void grid_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            try
            {
                // Only unit price cells are prepared. The cell is loaded with a stored price so
                // the user edits the same kind of price that CellEndEdit expects for the current
                // taxation method.
                if (grid.Columns[e.ColumnIndex].Name.Equals(clm_UnitPrice.Name))
                {
                    // 総コード件数取得
                    if (_SalesListDatas.Count == e.RowIndex)
                    {
                        // The new row has no SalesInputData yet, so there is no stored price to
                        // show.
                        return;
                    }
                    SalesInputData data = _SalesListDatas[e.RowIndex];
                    // The column switches to N2 while editing. CellEndEdit sets it back to
                    // clmUnitPriceDefaultCellStyleFormat_EnDouble.
                    grid.Columns[clm_UnitPrice.Name].DefaultCellStyle.Format = "N2";
                    DataGridViewCell CELL = grid.Rows[e.RowIndex].Cells[e.ColumnIndex];
                    double price = 0;
                    string taxationMethodValue = cmb_TaxationMethod.SelectedItem.Id;
                    // With taxation method "2", the tax-inclusive UnitPriceTax is loaded, matching
                    // CellEndEdit treating that entry as tax-inclusive. Other methods load
                    // UnitPrice. A null price shows 0.
                    if (taxationMethodValue.Equals("2"))
                    {
                        if (data.UnitPriceTax == null)
                        {
                            price = 0;
                        }
                        else
                        {
                            price = (double)data.UnitPriceTax;
                        }
                    }
                    else
                    {
                        if (data.UnitPrice == null)
                        {
                            price = 0;
                        }
                        else
                        {
                            price = (double)data.UnitPrice;
                        }
                    }
                    CELL.Value = price;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        #endregion

        #region 入力欄のメソッド
        private void btn_Sample_Click(object sender, EventArgs e)
        {
            // The sample line is shown in the grid before being appended, then totals are
            // recomputed over the list that now includes it.
            SalesInputData data = sample();
            setGridData(data);
            _SalesListDatas.Add(data);
            setUnitPrice();
        }
        /// <summary>
        /// cutoffDateautoボタンイベント
        /// </summary>
        private void btn_CutoffDateAuto_Click(object sender, EventArgs e)
        {
            try
            {
                // setBillingDate already recolours the label. The check below then overrides it: a
                // null loaded billing date, or one equal to the picker value, gives beforeColor.
                setBillingDate(_MasterCustomerRegData);
                if (_isInstructionsNumber)
                {
                    DateTime? loadedBillingDate = _instructionsNumberData.BillingDate;
                    if (loadedBillingDate != null && loadedBillingDate != dtp_BillingDate.Value)
                    {
                        lbl_BillingDate.ForeColor = changeColor;
                    }
                    else
                    {
                        lbl_BillingDate.ForeColor = beforeColor;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }


        /// <summary>
        /// 請求日時を取得
        /// </summary>
        /// <param name="data">取引先マスタのデータセット</param>
        /// <returns>請求日</returns>
        private DateTime? setBillingDate(DatType.MasterCustomerReg.MasterCustomerRegData data)
        {
            // Without customer data, nothing is computed and the billing date picker keeps its
            // value.
            if (data == null)
            {
                return null;
            }
            // 締日1が設定されていない場合、警告文表示
            if (data.CutoffDate1 == null)
            {
                ShowDefaultErrorMessageBox("締日1が設定されていません");
                return null;
            }

            // 請求日の算出
            DateTime? billingDate;
            // A missing document date is reported and leaves the billing date unchanged.
            if (dtp_DocumentDate.Value == null)
            {
                ShowDefaultErrorMessageBox("伝票日付が設定されていません");
                return null;
            }
            DateTime target = (DateTime)dtp_DocumentDate.Value;
            // 締日1が0（末日）の場合
            if (data.CutoffDate1 == 0)
            {
                // A CutoffDate1 of 0 makes the billing date the document date itself.
                billingDate = dtp_DocumentDate.Value;
            }
            // 伝票日の日が締日1以下の場合
            else if (target.Day <= data.CutoffDate1)
            {
                // The document day is on or before the first cutoff, so billing falls on that
                // cutoff in the same month. With CutoffDate1 31 and a document date of 10 February
                // 2023, checkCutoffDate clamps to 28 February.
                billingDate = checkCutoffDate(data.CutoffDate1.Value, dtp_DocumentDate.Value.Value);
            }
            // 締日2が設定されていない場合
            else if (data.CutoffDate2 == null)
            {
                // The day is past the only cutoff, so billing moves to that cutoff in the next
                // month. With CutoffDate1 20 and a document date of 25 March, the result is 20
                // April. AddMonths clamps the day too, so 31 January becomes 28 February in a
                // non-leap year.
                billingDate = checkCutoffDate(data.CutoffDate1.Value, dtp_DocumentDate.Value.Value);
                billingDate = ((DateTime)billingDate).AddMonths(1);
            }
            // 伝票日の日が締日2未満の場合
            else if (target.Day < data.CutoffDate2)
            {
                // The day is past the first cutoff but before the second, for example CutoffDate1
                // 10, CutoffDate2 25 and day 15, so billing is the 25th of the same month.
                billingDate = checkCutoffDate(data.CutoffDate2.Value, dtp_DocumentDate.Value.Value);
            }
            else if (data.CutoffDate1 > data.CutoffDate2)
            {
                // The day is past both cutoffs. The smaller cutoff in the next month is used:
                // CutoffDate1 25, CutoffDate2 10 and day 27 give the 10th next month. In the else
                // branch, CutoffDate1 10, CutoffDate2 25 and day 28 also give the 10th next month.
                billingDate = checkCutoffDate(data.CutoffDate2.Value, dtp_DocumentDate.Value.Value);
                billingDate = ((DateTime)billingDate).AddMonths(1);
            }
            else
            {
                billingDate = checkCutoffDate(data.CutoffDate1.Value, dtp_DocumentDate.Value.Value);
                billingDate = ((DateTime)billingDate).AddMonths(1);
            }

            // The computed date is written to the picker first, because the comparison below reads
            // it back from dtp_BillingDate.
            dtp_BillingDate.Value = billingDate;
            if (_isInstructionsNumber)
            {
                if (_instructionsNumberData.BillingDate == null)
                {
                    lbl_BillingDate.ForeColor = beforeColor;
                }
                else
                {
                    DateTime loadedBillingDate = (DateTime)_instructionsNumberData.BillingDate;
                    if (loadedBillingDate.CompareTo(dtp_BillingDate.Value.Value) != 0)
                    {
                        lbl_BillingDate.ForeColor = changeColor;
                    }
                    else
                    {
                        lbl_BillingDate.ForeColor = beforeColor;
                    }
                }
            }
            return billingDate;
        }

        /// <summary>
        /// 請求日、回収日を取得時に、入力した月のうち、存在しない日を存在する月の最大日付に変更する
        /// </summary>
        /// <param name="cutoffDate"></param>
        /// <param name="targetDateTime"></param>
        /// <returns></returns>
        private DateTime checkCutoffDate(int cutoffDate, DateTime targetDateTime)
        {
            // A cutoff of 0 returns the input unchanged, including its time of day. Otherwise the
            // day is set to the cutoff at midnight, clamped to the month's last day. For example,
            // 31 in April gives 30 April.
            DateTime target = targetDateTime;
            DateTime result;
            int maxDays = DateTime.DaysInMonth(target.Year, target.Month);

            if (cutoffDate == 0)
            {
                result = targetDateTime;
            }
            else
            {
                // 指定日がその月に存在しない場合、
                // 存在する最大日付に変更
                if (cutoffDate > maxDays)
                {
                    // The first day of the next month minus one day is the last day of the target
                    // month.
                    result = new DateTime(target.Year, target.Month, 1, 0, 0, 0);
                    result = result.AddMonths(1);
                    result = result.AddDays(-1);
                }
                else
                {
                    result = new DateTime(target.Year, target.Month, cutoffDate);
                }
            }
            return result;
        }

        /// <summary>
        /// datepaymentautoボタンイベント
        /// </summary>
        private void btn_DatePaymentAuto_Click(object sender, EventArgs e)
        {
            try
            {
                // Like the billing click, this overrides the colouring done in setDatePayment: a
                // null loaded payment date, or one equal to the picker value, gives beforeColor.
                setDatePayment(_MasterCustomerRegData);
                if (_isInstructionsNumber)
                {
                    DateTime? loadedDatePayment = _instructionsNumberData.DatePayment;
                    if (loadedDatePayment != null && loadedDatePayment != dtp_DatePayment.Value)
                    {
                        lbl_DatePayment.ForeColor = changeColor;
                    }
                    else
                    {
                        lbl_DatePayment.ForeColor = beforeColor;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 入金予定日を取得
        /// </summary>
        /// <param name="data">取引先マスタのデータセット</param>
        /// <returns>入金予定日</returns>
        private DateTime? setDatePayment(DatType.MasterCustomerReg.MasterCustomerRegData data)
        {
            // Without customer data, nothing is computed and the payment date picker keeps its
            // value.
            if (data == null)
            {
                return null;
            }
            DateTime? datePayment;
            //伝票日付
            if (dtp_DocumentDate.Value == null)
            {
                ShowDefaultErrorMessageBox("伝票日付が設定されていません");
                return null;
            }

            // The payment date starts from the billing date picker, not the document date, so the
            // billing date must be set first. DateRecoveryMonths and DateRecoveryDay must also
            // hold values, or their Value access throws into the click handler's catch.
            datePayment = dtp_BillingDate.Value.Value;
            datePayment = ((DateTime)datePayment).AddMonths(data.DateRecoveryMonths.Value);

            // A DateRecoveryDay of 0 keeps the billing day, shifted by DateRecoveryMonths.
            if (data.DateRecoveryDay.Value != 0)
            {
                // With a billing date of 20 April, DateRecoveryMonths 1 and DateRecoveryDay 10,
                // the result is 20 May, moved to 10 May. With DateRecoveryMonths 0, 20 April is
                // past day 10, so the result is 10 April moved one month on to 10 May.
                if (((DateTime)datePayment).Day <= data.DateRecoveryDay.Value || data.DateRecoveryMonths.Value != 0)
                {
                    datePayment = checkCutoffDate(data.DateRecoveryDay.Value, (DateTime)datePayment);
                }
                else
                {
                    datePayment = checkCutoffDate(data.DateRecoveryDay.Value, (DateTime)datePayment);
                    datePayment = ((DateTime)datePayment).AddMonths(1);
                }
            }

            dtp_DatePayment.Value = datePayment;
            if (_isInstructionsNumber)
            {
                if (_instructionsNumberData.DatePayment == null)
                {
                    lbl_DatePayment.ForeColor = beforeColor;
                }
                else
                {
                    DateTime loadedDatePayment = (DateTime)_instructionsNumberData.DatePayment;
                    if (loadedDatePayment.CompareTo(dtp_DatePayment.Value.Value) != 0)
                    {
                        lbl_DatePayment.ForeColor = changeColor;
                    }
                    else
                    {
                        lbl_DatePayment.ForeColor = beforeColor;
                    }
                }
            }
            return datePayment;
        }

        /// <summary>
        /// 税区分SelectionChangeCommittedイベント
        /// </summary>
        private void cmb_TaxCategory_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // Totals are recomputed before the label colour is decided, whatever the comparison
            // outcome.
            setUnitPrice();
            if (_isInstructionsNumber)
            {
                if (!_instructionsNumberData.TaxCategory.Equals(cmb_TaxCategory.SelectedItem.Id))
                {
                    // A differing selection counts as a change only if the loaded record had a tax
                    // category. An empty loaded value keeps beforeColor.
                    if (string.IsNullOrEmpty(_instructionsNumberData.TaxCategory))
                    {
                        lbl_TaxCategory.ForeColor = beforeColor;
                    }
                    else
                    {
                        lbl_TaxCategory.ForeColor = changeColor;
                    }
                }
                else
                {
                    lbl_TaxCategory.ForeColor = beforeColor;
                }
            }
        }

        /// <summary>
        /// 端数処理を行う
        /// </summary>
        /// <param name="data">計算する値</param>
        /// <returns></returns>
        private int setFraction(double data)
        {
            // Without customer data or a Fraction setting, the value is truncated toward zero:
            // 12.7 becomes 12 and -3.5 becomes -3.
            if (_MasterCustomerRegData == null || _MasterCustomerRegData.Fraction == null)
            {
                return (int)data;
            }
            // Otherwise the customer's Fraction code decides the rounding through
            // CommonConstantClass.getFraction.
            return CommonProcessLib.CommonConstantClass.getFraction(data, (int)_MasterCustomerRegData.Fraction);
        }

        /// <summary>
        /// 金額、金額(内税)、合計金額、合計金額(内消費税)を再計算して画面に設定し直す
        /// </summary>
        /// <param name="type"></param>
        private void setUnitPrice(_UnitPriceType type)
        {
            // netTotal is a double so non-yen totals can keep fractions. The gross and tax totals
            // are whole numbers.
            double netTotal = 0;
            long grossTotal = 0;
            long taxTotal = 0;
            for (int i = 0; i < _SalesListDatas.Count; i++)
            {
                var data = _SalesListDatas[i];
                // Lines missing a price or quantity add nothing to the totals, and their grid
                // cells are not rewritten.
                if (data.UnitPrice == null || data.Quantity == null)
                {
                    continue;
                }
                double BeforeAmountTax = 0;
                double AmountTax = 0;
                long amountResult = 0;
                // In UnitPriceTypeC prices are tax-inclusive. netTotal collects the rounded gross
                // minus the rounded tax part, and grossTotal collects the gross.
                if (type == _UnitPriceType.UnitPriceTypeC)
                {
                    // The rate from setRate is applied to UnitPriceTax and the result is stored
                    // back into the line.
                    data.UnitPriceTax = setRate((double)data.UnitPriceTax);
                    BeforeAmountTax = (double)data.UnitPriceTax;
                    amountResult = setFraction(_consumptionTaxTableData.getAmountTax(BeforeAmountTax) * (int)data.Quantity);
                    netTotal = netTotal + setFraction(BeforeAmountTax * (int)data.Quantity) - amountResult;
                    int fraction = 0;
                    if (_MasterCustomerRegData != null && _MasterCustomerRegData.Fraction != null)
                    {
                        fraction = (int)_MasterCustomerRegData.Fraction;
                    }
                    else
                    {
                        // When there is no customer, or no Fraction set, fraction code 1 is passed
                        // to getFraction here, whereas setFraction truncates in that case.
                        fraction = 1;
                    }
                    AmountTax = CommonProcessLib.CommonConstantClass.getFraction(BeforeAmountTax * (int)data.Quantity, fraction);
                    grossTotal = grossTotal + (long)AmountTax;
                }
                else
                {
                    if (_isRate)
                    {
                        // The rate always applies to the price as entered, kept in UnitPriceDol,
                        // so pressing the rate button again does not apply it twice.
                        data.UnitPriceDol = data.UnitPriceDol ?? data.UnitPrice;
                        data.UnitPrice = data.UnitPriceDol;
                    }
                    // After the rate, the price is cut to 2 decimals. For example, 10.456 becomes
                    // 10.45.
                    data.UnitPrice = ToRoundDown(setRate((double)data.UnitPrice), 2);
                    BeforeAmountTax = (double)data.UnitPrice;
                    // With UnitPrice 100, Quantity 3 and 税率 of 0.1 when truncating, the tax is
                    // setFraction(30) = 30. AmountTax and grossTotal get setFraction(330) = 330,
                    // and the line contributes 30 to the tax total.
                    amountResult = setFraction(BeforeAmountTax * (int)data.Quantity * _consumptionTaxTableData.税率);
                    AmountTax = setFraction(amountResult + BeforeAmountTax * (int)data.Quantity);
                    grossTotal = grossTotal + setFraction(amountResult + BeforeAmountTax * (int)data.Quantity);
                    // In yen mode the pre-tax part is gross minus tax (330 - 30 = 300 in the
                    // example). Otherwise it is the unrounded price times quantity.
                    if (rbn_En.Checked)
                    { 
                        netTotal = netTotal + AmountTax - amountResult; 
                    }
                    else
                    {
                        netTotal += (BeforeAmountTax * (int)data.Quantity);
                    }
                    // The Amount cell shows the pre-tax line amount, not the gross used above.
                    AmountTax = BeforeAmountTax * (int)data.Quantity;
                }

                // The unit price cell is overwritten with the price actually used, cut to 2
                // decimals.
                grid.Rows[i].Cells[clm_UnitPrice.Name].Value = ToRoundDown(BeforeAmountTax, 2);
                if (data.Quantity != null)
                {
                    taxTotal = taxTotal + amountResult;
                    string taxMethod = cmb_TaxationMethod.SelectedItem.Id;
                    // With taxation method "3" and non-yen currency, the amount is shown
                    // unrounded. Every other case goes through setFraction.
                    if (taxMethod.Equals("3") && rbn_En.Checked == false)
                {
                    grid.Rows[i].Cells[clm_Amount.Name].Value = AmountTax;
                    }
                    else
                    {
                        grid.Rows[i].Cells[clm_Amount.Name].Value = setFraction(AmountTax);
                    }
                }
            }

            // rbn_En chooses between the yen and non-yen string formats for all three total boxes.
            string strFormat = string.Empty;
            if (rbn_En.Checked)
            {
                strFormat = EnStringFormat;
            }
            else
            {
                strFormat = DolStringFormat;
            }

            if (type == _UnitPriceType.UnitPriceTypeC)
            {
                // The subtotal box (tbx_TotalTax) shows "-" for UnitPriceTypeC. Otherwise it gets
                // netTotal, the pre-tax total from the loop.
                tbx_TotalTax.Text = "-";
            }
            else
            {
                if (rbn_En.Checked)
                {
                    // In yen mode, netTotal is cast to long, dropping any fraction.
                    tbx_TotalTax.Text = string.Format(strFormat, (long)netTotal);
                }
                else
                {
                    tbx_TotalTax.Text = string.Format(strFormat, netTotal);
                }
            }
            // Type D computes tax once on the pre-tax total, replacing the per-line tax sum in
            // taxTotal. It also rebuilds the grand total as setFraction(netTotal + taxTotal), so
            // rounding happens once instead of per line.
            if (_UnitPriceType.UnitPriceTypeD == type)
            {
                // Two lines of 105 × 1 with 税率 0.1 and truncation give a per-line tax of 10 each,
                // 20 in total. Type D taxes the 210 net once and gets 21.
                taxTotal = setFraction(netTotal * _consumptionTaxTableData.税率);
            }
            // The tax total goes to txb_Amount_Hidde in the same format as the other totals.
            txb_Amount_Hidde.Text = string.Format(strFormat, taxTotal);

            int discount = 0;
            // An empty or non-integer discount counts as 0.
            if (!string.IsNullOrEmpty(tbx_Discount.Text))
            {
                bool isParse = int.TryParse(tbx_Discount.Text, out discount);
                if (!isParse)
                {
                    discount = 0;
                }
            }

            if (_UnitPriceType.UnitPriceTypeD == type)
            {
                grossTotal = setFraction(netTotal + taxTotal);
            }
            // The displayed grand total is the gross total minus the discount.
            tbx_TotalAmount.Text = string.Format(strFormat, grossTotal - discount);

        }

        private double setRate(double price)
        {
            // Only when _isRate is set is the price multiplied by the number in tbx_Rate.
            // Otherwise it is returned unchanged.
            if (_isRate)
            {
                double rate = 0;
                double.TryParse(tbx_Rate.Text, out rate);
                price = price * rate;
            }
            return price;
        }

        /// <summary>
        /// 小数点切り捨て
        /// </summary>
        /// <param name="dValue"></param>
        /// <param name="iDigits"></param>
        /// <returns></returns>
        public static double ToRoundDown(double dValue, int iDigits)
        {
            // Cuts toward zero at iDigits decimals. With 2 digits, 12.349 gives floor(1234.9) /
            // 100 = 12.34, and -12.349 gives ceiling(-1234.9) / 100 = -12.34.
            double dCoef = System.Math.Pow(10, iDigits);

            return dValue > 0 ? System.Math.Floor(dValue * dCoef) / dCoef :
                                System.Math.Ceiling(dValue * dCoef) / dCoef;
        }



        /// <summary>
        /// 指示書番号ボタンClickイベント
        /// </summary>
        private void btn_InstructionsNumber_Click(object sender, EventArgs e)
        {
            DBAccess access = null;
            // Comparison mode is switched off first, so if this load fails or is refused, no edits
            // are compared with the previous record.
            _isInstructionsNumber = false;
            try
            {
                // 指示書番号が入力されてない場合は処理を行わない
                if (string.IsNullOrEmpty(lbx_InstructionsNumber.Text))
                {
                    ShowDefaultErrorMessageBox("指示書番号を入力してください");
                    return;
                }

                // Carriage returns and trailing newlines are removed before splitting. The text A
                // CR LF B CR LF becomes A LF B, giving two numbers. Blank lines in the middle
                // still count as entries.
                string temp = lbx_InstructionsNumber.Text.Replace('\r'.ToString(), "");

                string[] instructionsNumbers;
                temp = temp.TrimEnd('\n');
                instructionsNumbers = temp.Split('\n');
                // At most 10 numbers are accepted. An 11th stops before any database access.
                if (instructionsNumbers.Length > 10)
                {
                    ShowDefaultErrorMessageBox("指示書番号が10件を超えています。");
                    return;
                }
                // The connection is opened only after validation passes. The finally block
                // disconnects it only if it was created.
                access = new DBAccess(Globals.InitParam);
                access.Connect();
                List<DataRow> listRow = new List<DataRow>();
                listRow = get見積データ関係For指示書番号(access, instructionsNumbers);

                // The rows fetched for the entered numbers are handed to Reflection.
                Reflection(listRow);

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                if (access != null)
                {
                    access.Disconnect();
                }
            }
        }

        private void tbx_CustomerCode_Validating(object sender, CancelEventArgs e)
        {
            try
            {
                // The typed code is matched against each customer item's Id. The first match
                // selects that customer and parses its _Code as an int.
                bool isMatchingValue = false;
                int custCode = 0;
                foreach (CustomComboBoxItemType item in cmb_CustomerName.Items)
                {
                    if (item.Id.Equals(tbx_CustomerCode.Text))
                    {
                        custCode = int.Parse(item._Code);
                        cmb_CustomerName.ItemSelect(item.Id);
                        isMatchingValue = true;
                        break;
                    }
                }
                // 一致する取引先がない場合
                if (!isMatchingValue)
                {
                    // With no match, the customer, dates and billing fields are cleared and
                    // _MasterCustomerRegData is set to null. Later billing and payment date calls
                    // then return null, and setFraction truncates.
                    cmb_CustomerName.ItemSelect(CommonProcessLib.CommonConstantClass._BlankCode);
                    dtp_BillingDate.Value = null;
                    dtp_DatePayment.Value = null;
                    txb_Billing.Text = string.Empty;
                    cmb_Billing.ItemSelect(CommonProcessLib.CommonConstantClass._BlankCode);
                    _MasterCustomerRegData = null;
                }
                else
                {
                    // Billing data is loaded for the matched customer's parsed code.
                    setBillingData(custCode);
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion

        private void cmb_CustomerName_SelectionChangeCommitted(object sender, EventArgs e)
        {
        }
    }
}
