/*
 * Handles events on the sales input form. Choosing a customer fills the billing-destination combo.
 * Choosing a billing destination loads its master row into _MasterCustomerRegData, which then
 * drives the billing date, payment date, tax category and taxation method controls. Taxation
 * method and tax category choose the unit price type that setUnitPrice applies, and the taxation
 * method also decides whether the currency and exchange-rate controls are enabled, while
 * changeCurrency sets the grid number formats. When _isInstructionsNumber is set, most Validated
 * and SelectionChangeCommitted handlers compare their control with _instructionsNumberData and
 * paint its label changeColor or beforeColor.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using System.Globalization;

using CommonControlsLib.Controls;

using CommonClassLib.Db;

using DatType.MasterCustomerReg;

using PayMaster;

using CommonProcessLib;
using CommonClassLib;
using DatType.InstructionsNumber;
using DatType;

namespace SalesInput
{
    public partial class SalesInputForm : Form
    {
        #region 関数

        #region 請求関係

        /// <summary>
        /// Rebuilds the billing-destination combo for one customer and returns true only when the
        /// customer has at least one billing row; a database or parse failure is shown in a message
        /// box and returns false. The list always starts with the blank item, so rows A and B give
        /// [blank, A, B], and A at index 1 is selected with its master data, dates and tax settings
        /// loaded. With no rows only the blank item is selected and no master data is loaded.
        /// </summary>
        private bool setBillingData(int 顧客ID)
        {
            DBAccess db = null;
            CustomComboBoxItemType item;
            bool result = false;
            try
            {

                // Clearing first keeps the previous customer's billing destinations out of the
                // list, and emptying the text box keeps it from showing an id that is no longer
                // listed.
                cmb_Billing.Clear() ;
                txb_Billing.Text = string.Empty;

                db = new DBAccess(Globals.InitParam);
                db.Connect();


                DataRowCollection rows = db.Select請求先マスターFor顧客ID(顧客ID);


                if (rows.Count == 0)
                {
                    result = false;
                }
                else
                {
                    result = true;
                }


                foreach (DataRow row in rows)
                {
                   
                    item = new CustomComboBoxItemType(row["請求先no"].ToString(), row["請求先名"].ToString());
                    cmb_Billing.Items.Add(item);
                }

                // The blank entry is inserted after the loop so it sits at index 0, ahead of the
                // database order.
                item = new CustomComboBoxItemType(CommonConstantClass._BlankCode, CommonConstantClass._BlankName);
                cmb_Billing.Items.Insert(0, item);

                cmb_Billing.SelectedIndex = 0;
                if (cmb_Billing.Items.Count > 1)
                {

                    cmb_Billing.SelectedIndex = 1;

                    txb_Billing.Text = cmb_Billing.SelectedItem.Id;

                    // Order matters here: getBillingData replaces _MasterCustomerRegData, and the
                    // three calls after it read the new object.
                    getBillingData(int.Parse(cmb_Billing.SelectedItem.Id));

                    setBillingDate(_MasterCustomerRegData);

                    setDatePayment(_MasterCustomerRegData);

                    setTaxCategoryANDTaxationMethod();
                }


                // The colour is set even when only the blank item is selected, so a customer with
                // no billing rows is compared against the instruction's BillingID using the blank
                // item's id.
                if (_isInstructionsNumber)
                {
                    if (!_instructionsNumberData.BillingID.Equals(cmb_Billing.SelectedItem.Id))
                    {
                        lbl_Billing.ForeColor = changeColor;
                    }
                    else
                    {
                        lbl_Billing.ForeColor = beforeColor;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
                result = false;
            }
            finally
            {
                if (db != null)
                {
                    db.Disconnect();
                }
            }

            return result;
        }

        /// <summary>
        /// Lets the user type a billing number instead of picking it from the combo. The text must
        /// equal an item Id exactly, so "012" does not match "12". On a match the combo follows the
        /// text and the billing master is reloaded. With no match the combo falls back to the blank
        /// item, and both dates and _MasterCustomerRegData are cleared. Validation is never
        /// cancelled, so focus can always leave the box.
        /// </summary>
        private void txb_Billing_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                bool isMatchingValue = false;
                foreach (CustomComboBoxItemType item in cmb_Billing.Items)
                {
                    if (item.Id.Equals(txb_Billing.Text))
                    {
                        cmb_Billing.ItemSelect(item.Id);
                        isMatchingValue = true;

                        getBillingData(int.Parse(item.Id));

                        setBillingDate(_MasterCustomerRegData);

                        setDatePayment(_MasterCustomerRegData);

                        setTaxCategoryANDTaxationMethod();

                        break;
                    }
                }

                if (isMatchingValue == false)
                {
                    // With _MasterCustomerRegData cleared, later date recalculations receive null
                    // until a valid billing destination is chosen again.
                    cmb_Billing.ItemSelect(CommonConstantClass._BlankCode);
                    dtp_BillingDate.Value = null;
                    dtp_DatePayment.Value = null;
                    _MasterCustomerRegData = null;



                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }


        }

        /// <summary>
        /// Runs only when the user commits a choice in the combo, not when code sets SelectedIndex,
        /// so the selections made in setBillingData do not re-enter here.
        /// </summary>
        private void cmb_Billing_SelectionChangeCommitted(object sender, EventArgs e)
        {
            bool isBlankSelected = false;

            try
            {
                CustomComboBoxItemType item = cmb_Billing.SelectedItem;
                if (!item.Id.Equals(CommonConstantClass._BlankCode))
                {
                    txb_Billing.Text = item.Id;
                }
                else
                {

                    isBlankSelected = true;

                    dtp_BillingDate.Value = null;
                    dtp_DatePayment.Value = null;
                    txb_Billing.Text = string.Empty;

                    _MasterCustomerRegData = null;
                }

                // The label colour is updated before the blank case returns, so choosing the blank
                // item is still compared against the instruction's BillingID.
                if (_isInstructionsNumber)
                {
                    if (!_instructionsNumberData.BillingID.Equals(item.Id))
                    {
                        lbl_Billing.ForeColor = changeColor;
                    }
                    else
                    {
                        lbl_Billing.ForeColor = beforeColor;
                    }
                }

                if (isBlankSelected)
                {
                    return;
                }



                // Reloads in the same order as setBillingData, and then calls changeCurrency so
                // the grid formats and rate controls follow the new settings.
                getBillingData(int.Parse(item.Id));

                setBillingDate(_MasterCustomerRegData);

                setDatePayment(_MasterCustomerRegData);

                setTaxCategoryANDTaxationMethod();
                changeCurrency();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
        }


        /// <summary>
        /// Copies the tax fields of _MasterCustomerRegData into the two combos. It must run only
        /// after getBillingData has set that object, because a null object throws here. An empty
        /// TaxCategory selects the first entry of the tax category combo instead of searching for a
        /// match.
        /// </summary>
        private void setTaxCategoryANDTaxationMethod()
        {
            if (string.IsNullOrEmpty(_MasterCustomerRegData.TaxCategory))
            {
                cmb_TaxCategory.SelectedIndex = 0;
            }
            else
            {
                cmb_TaxCategory.ItemSelect(_MasterCustomerRegData.TaxCategory);
            }
            // checkTaxationMethod may overwrite or lock the tax category that was just chosen, for
            // example forcing it to "1" when the method is "2", so it has to run after both combos
            // are set. checkTaxExemption then sets the currency controls from the same method.
            cmb_TaxationMethod.ItemSelect(_MasterCustomerRegData.TaxationMethod.ToString());

            checkTaxationMethod();

            checkTaxExemption();
        }




        /// <summary>
        /// Loads the billing master row for BillingNo into a new _MasterCustomerRegData, which the
        /// date and tax methods read afterwards. Errors are shown in a message box and not
        /// rethrown, including an empty result where rows[0] throws. Callers therefore carry on
        /// with whatever _MasterCustomerRegData holds at that point.
        /// </summary>
        private void getBillingData(int BillingNo)
        {
            DBAccess db = null;

            try
            {



                db = new DBAccess(Globals.InitParam);
                db.Connect();


                DataRowCollection rows = db.Select請求先マスターForMAX請求先no(BillingNo);


                DataRow row = rows[0];


                _MasterCustomerRegData = new MasterCustomerRegData();

                // Both cutoff days are optional: a DBNull or empty value leaves the property at
                // its default. The fields parsed below must hold integer text, or int.Parse
                // throws.
                if (row["締日1"] != null && !string.IsNullOrEmpty(row["締日1"].ToString()))
                {
                    _MasterCustomerRegData.CutoffDate1 = int.Parse(row["締日1"].ToString());
                }

                if (row["締日2"] != null && !string.IsNullOrEmpty(row["締日2"].ToString()))
                {
                    _MasterCustomerRegData.CutoffDate2 = int.Parse(row["締日2"].ToString());
                }

                _MasterCustomerRegData.Fraction = int.Parse(row["端数処理"].ToString());
                _MasterCustomerRegData.DateRecoveryMonths = int.Parse(row["回収予定月数"].ToString());
                _MasterCustomerRegData.DateRecoveryDay = int.Parse(row["回収予定日数"].ToString());
                _MasterCustomerRegData.TaxationMethod = int.Parse(row["課税方法"].ToString());
                _MasterCustomerRegData.TaxCategory = row["税率"].ToString();
                _MasterCustomerRegData.PrivateVoucher = row["専用伝票"].ToString();

                // The row stores the title as a number. The display text is the 名称 of the 区分マスター
                // row found with 区分コード_敬称 and that number, so a number with no such row makes
                // titleRows[0] throw.
                int title = int.Parse(row["敬称"].ToString());
                DataRowCollection titleRows = db.Select区分マスターFor区分idAnd区分コード(CommonConstantClass.区分コード_敬称, title);
                DataRow titleRow = titleRows[0];
                _MasterCustomerRegData.Title = titleRow["名称"].ToString();




            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
            finally
            {
                if (db != null)
                {
                    db.Disconnect();
                }
            }





        }

        #endregion



        /// <summary>
        /// When the selected taxation method id is "3", the currency group, rate box and rate
        /// button are enabled. For any other id they are disabled and rbn_En is checked, so the
        /// grid returns to the rbn_En formatting.
        /// </summary>
        private void checkTaxExemption()
        {

            bool isTaxExempt = false;

            if (cmb_TaxationMethod.SelectedItem.Id.Equals("3"))
            {
                isTaxExempt = true;
            }
            else
            {
                isTaxExempt = false;
                rbn_En.Checked = true;
            }

            grb_Currency.Enabled = isTaxExempt;
            tbx_Rate.Enabled = isTaxExempt;
            btn_Rate.Enabled = isTaxExempt;

            // changeCurrency sets tbx_Rate and btn_Rate again from rbn_En, so that setting is the
            // one these two controls keep.
            changeCurrency();
        }

        /// <summary>
        /// Recalculates in this order: tax category lock, unit prices, currency controls.
        /// checkTaxationMethod already ends with setUnitPrice, so prices are computed twice here.
        /// The label counts as unchanged when the instruction has no taxation method at all.
        /// </summary>
        private void cmb_TaxationMethod_SelectionChangeCommitted(object sender, EventArgs e)
        {

            try
            {
                checkTaxationMethod();
                setUnitPrice();

                checkTaxExemption();


                if (_isInstructionsNumber)
                {
                    if (!_instructionsNumberData.TaxationMethod.Equals(cmb_TaxationMethod.SelectedItem.Id))
                    {
                        if (string.IsNullOrEmpty(_instructionsNumberData.TaxationMethod))
                        {
                            lbl_TaxationMethod.ForeColor = beforeColor;
                        }
                        else
                        {
                            lbl_TaxationMethod.ForeColor = changeColor;
                        }
                    }
                    else
                    {
                        lbl_TaxationMethod.ForeColor = beforeColor;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }





        }

        /// <summary>
        /// Chooses the unit price type from the selected taxation method and tax category. Method
        /// "1" maps category "1" to B, "2" to D and "3" to C. Method "2" gives A, and method "3"
        /// gives C. Both C cases also show "-" as the total. Any other combination, such as method
        /// "1" with the blank category, calls no overload and changes nothing.
        /// </summary>
        private void setUnitPrice()
        {
            CustomComboBoxItemType taxCategory = cmb_TaxCategory.SelectedItem;
            CustomComboBoxItemType taxationMethod = cmb_TaxationMethod.SelectedItem;

            if (taxationMethod.Id.Equals("1"))
            {


                if (taxCategory.Id.Equals("1"))
                {
                    setUnitPrice(_UnitPriceType.UnitPriceTypeB);
                }
                else if (taxCategory.Id.Equals("2"))
                {
                    setUnitPrice(_UnitPriceType.UnitPriceTypeD);
                }
                else if (taxCategory.Id.Equals("3"))
                {

                    setUnitPrice(_UnitPriceType.UnitPriceTypeC);
                    tbx_TotalAmount.Text = "-";
                }
            }
            else if (taxationMethod.Id.Equals("2"))
            {
                setUnitPrice(_UnitPriceType.UnitPriceTypeA);
            }
            else if (taxationMethod.Id.Equals("3"))
            {
                setUnitPrice(_UnitPriceType.UnitPriceTypeC);
                tbx_TotalAmount.Text = "-";
            }
        }


        /// <summary>
        /// Keeps the tax category consistent with the taxation method. "1" lets the user choose,
        /// "2" forces category "1" and locks the combo, and "3" selects the blank category and
        /// locks it. Other ids leave the combo as it is. Prices are recomputed at the end because
        /// the category may have changed.
        /// </summary>
        private void checkTaxationMethod()
        {

            string TaxationMethod = cmb_TaxationMethod.SelectedItem.Id;





            if (TaxationMethod.Equals("1"))
            {
                cmb_TaxCategory.Enabled = true;


            }
            else if (TaxationMethod.Equals("2"))
            {
                cmb_TaxCategory.ItemSelect("1");
                cmb_TaxCategory.Enabled = false;
            }
            else if (TaxationMethod.Equals("3"))
            {

                cmb_TaxCategory.ItemSelect(CommonConstantClass._BlankCode);
                cmb_TaxCategory.Enabled = false;
            }

            setUnitPrice();
        }

        /// <summary>
        /// A changed discount affects the computed prices, so they are recomputed whenever focus
        /// leaves the discount box.
        /// </summary>
        private void tbx_Discount_Leave(object sender, EventArgs e)
        {
            setUnitPrice();
        }



        /// <summary>
        /// setDatePayment runs again with the current master data each time the billing date is
        /// validated, and then the date label is compared with the loaded instruction.
        /// </summary>
        private void dtp_BillingDate_Validated(object sender, EventArgs e)
        {
            try
            {





                setDatePayment(_MasterCustomerRegData);

                if (_isInstructionsNumber)
                {
                    // With no date in the instruction the picker is shown as unchanged.
                    DateTime? val = _instructionsNumberData.BillingDate;
                    if (val != null && val != dtp_BillingDate.Value)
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
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
        }

        /// <summary>
        /// Only colours the label, because a payment date edit triggers no recalculation. A null
        /// instruction date counts as unchanged. Otherwise the nullable comparison decides, so a
        /// cleared picker compared with a stored date counts as changed.
        /// </summary>
        private void dtp_DatePayment_Validated(object sender, EventArgs e)
        {



            if (_isInstructionsNumber)
            {
                DateTime? val = _instructionsNumberData.DatePayment;
                if (val != null && val != dtp_DatePayment.Value)
                {
                    lbl_DatePayment.ForeColor = changeColor;
                }
                else
                {
                    lbl_DatePayment.ForeColor = beforeColor;
                }
            }
        }

        /// <summary>
        /// If the instruction has no sales representative, the label stays unchanged whatever is
        /// chosen.
        /// </summary>
        private void cmb_Sales_SelectionChangeCommitted(object sender, EventArgs e)
        {
            if (_isInstructionsNumber)
            {
                if (!_instructionsNumberData.SalesRepresentative.Equals(cmb_Sales.SelectedItem.Id))
                {
                    if (string.IsNullOrEmpty(_instructionsNumberData.SalesRepresentative))
                    {
                        lbl_Sales.ForeColor = beforeColor;
                    }
                    else
                    {
                        lbl_Sales.ForeColor = changeColor;
                    }
                }
                else
                {
                    lbl_Sales.ForeColor = beforeColor;
                }
            }
        }


        /// <summary>
        /// Makes a single click open a combo-box cell's list. Clicks on the header row or header
        /// column carry index -1 and are ignored. Other cells of a DataGridViewComboBoxColumn enter
        /// edit mode and have their editing control dropped down. The type test is exact, so a
        /// column class derived from DataGridViewComboBoxColumn keeps the normal click behaviour.
        /// </summary>
        private void grid_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                if (e.RowIndex == -1 || e.ColumnIndex == -1)
                {
                    return;
                }

                DataGridView dataGridView = (DataGridView)sender;
                if (dataGridView.Columns[e.ColumnIndex].GetType().Equals(typeof(DataGridViewComboBoxColumn)))
                {
                    dataGridView.BeginEdit(true);
                    var comboBoxEditor = dataGridView.EditingControl as DataGridViewComboBoxEditingControl;
                    comboBoxEditor.DroppedDown = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
        }

        private void lbx_InstructionsNumber_Validated(object sender, EventArgs e)
        {
            if (_isInstructionsNumber)
            {
                // The text box holds one number per line, while the loaded instruction stores them
                // comma-separated, so "A1\r\nA2" is compared as "A1,A2".
                string instructionsNumber = lbx_InstructionsNumber.Text.Replace("\r\n", ",");

                // An instruction with no numbers keeps the label unchanged whatever is typed.
                // Otherwise any difference marks it changed, including a different order such as
                // "A2,A1".
                if (!_instructionsNumberData.InstructionsNumber.Equals(instructionsNumber))
                {
                    if (string.IsNullOrEmpty(_instructionsNumberData.InstructionsNumber))
                    {
                        lbl_InstructionsNumber.ForeColor = beforeColor;
                    }
                    else
                    {
                        lbl_InstructionsNumber.ForeColor = changeColor;
                    }
                }
                else
                {
                    lbl_InstructionsNumber.ForeColor = beforeColor;
                }
            }
        }

        /// <summary>
        /// Uses a plain string comparison with the memo, and an empty instruction memo never marks
        /// the label changed.
        /// </summary>
        private void txb_Memo_Validated(object sender, EventArgs e)
        {
            if (_isInstructionsNumber)
            {
                if (!_instructionsNumberData.Memo.Equals(txb_Memo.Text))
                {
                    if (string.IsNullOrEmpty(_instructionsNumberData.Memo))
                    {
                        lbl_Memo.ForeColor = beforeColor;
                    }
                    else
                    {
                        lbl_Memo.ForeColor = changeColor;
                    }
                }
                else
                {
                    lbl_Memo.ForeColor = beforeColor;
                }
            }
        }

        /// <summary>
        /// The discount is compared as text, so "100" and "100.0" count as different. An empty
        /// instruction discount leaves the label unchanged.
        /// </summary>
        private void tbx_Discount_Validated(object sender, EventArgs e)
        {
            if (_isInstructionsNumber)
            {
                if (!_instructionsNumberData.Discount.Equals(tbx_Discount.Text))
                {
                    if (string.IsNullOrEmpty(_instructionsNumberData.Discount))
                    {
                        lbl_Discount.ForeColor = beforeColor;
                    }
                    else
                    {
                        lbl_Discount.ForeColor = changeColor;
                    }
                }
                else
                {
                    lbl_Discount.ForeColor = beforeColor;
                }
            }
        }

        /// <summary>
        /// In instruction mode this compares the instruction's CustomerID with the customer combo's
        /// Id, then rebuilds the billing list from that combo item's _Code. Outside instruction
        /// mode it does nothing.
        /// </summary>
        private void tbx_CustomerCode_Validated(object sender, EventArgs e)
        {
            if (_isInstructionsNumber)
            {
                if (!_instructionsNumberData.CustomerID.Equals(cmb_CustomerName.SelectedItem.Id))
                {
                    lbl_Customer.ForeColor = changeColor;
                }
                else
                {
                    lbl_Customer.ForeColor = beforeColor;
                }
                setBillingData(int.Parse(cmb_CustomerName.SelectedItem._Code));
            }
        }

        /// <summary>
        /// Runs after txb_Billing_Validating has matched the typed number to a combo item, and
        /// colours the billing label from the combo's Id.
        /// </summary>
        private void txb_Billing_Validated(object sender, EventArgs e)
        {
            if (_isInstructionsNumber)
            {
                if (!_instructionsNumberData.BillingID.Equals(cmb_Billing.SelectedItem.Id))
                {
                    lbl_Billing.ForeColor = changeColor;
                }
                else
                {
                    lbl_Billing.ForeColor = beforeColor;
                }
            }
        }


        /// <summary>
        /// Loads the consumption tax row for the document date into a new _consumptionTaxTableData.
        /// The document date picker must hold a value, because .Value.Value throws on null. If no
        /// row matches, an exception carrying the user message is raised. Any error is passed to
        /// the caller after finally closes the connection.
        /// </summary>
        private void getConsumptionTaxTableData()
        {

            DBAccess db = null;
            try
            {
                _consumptionTaxTableData = new ConsumptionTaxTableData();
                DateTime date = dtp_DocumentDate.Value.Value;




                db = new DBAccess(Globals.InitParam);
                db.Connect();


                DataRowCollection rows = db.Select消費税テーブル(date);

                if (rows.Count == 0)
                {
                    throw new Exception("登録された伝票日付に該当する消費税が見つかりませんでした");
                }

                DataRow row = rows[0];


                // Each value is unboxed as decimal before the conversion to double, so these
                // columns must hold decimal values; any other numeric type throws
                // InvalidCastException.
                _consumptionTaxTableData.消費税 = (double)(decimal)row["消費税"];
                _consumptionTaxTableData.税率 = (double)(decimal)row["税率"];
                _consumptionTaxTableData.税 = (double)(decimal)row["税"];

            }
            catch(Exception ex)
            {
                throw ex;
            }
            finally
            {
                if (db != null)
                {
                    db.Disconnect();
                }
            }

        }

        /// <summary>
        /// After the colour check, the billing and payment dates are derived again. Then the tax
        /// row for the new date is loaded, and only after that are prices recomputed. Any error,
        /// including a missing tax row, ends in a message box and skips the steps that follow.
        /// </summary>
        private void dtp_DocumentDate_Validated(object sender, EventArgs e)
        {
            try
            {
                if (_isInstructionsNumber)
                {
                    if (!_instructionsNumberData.DocumentDate.HasValue)
                    {
                        lbl_DocumentDate.ForeColor = beforeColor;
                    }
                    else
                    {
                        DateTime val = _instructionsNumberData.DocumentDate.Value;
                        // CompareTo compares the full DateTime, so the same day with a different
                        // time of day counts as changed.
                        if (val.CompareTo(dtp_DocumentDate.Value.Value) != 0)
                        {
                            lbl_DocumentDate.ForeColor = changeColor;
                        }
                        else
                        {
                            lbl_DocumentDate.ForeColor = beforeColor;
                        }
                    }
                }

                setBillingDate(_MasterCustomerRegData);
                setDatePayment(_MasterCustomerRegData);
                getConsumptionTaxTableData();
                setUnitPrice();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
        }

        /// <summary>
        /// Delete キーで選択した行を、UserDeletingRow の処理（明細データからの削除）を通して削除する
        /// Mono の DataGridView は Delete キーの行削除で UserDeletingRow を起こさないため、画面側で削除する
        /// </summary>
        private void grid_KeyDown(object sender, KeyEventArgs e)
        {
            // While a cell is being edited, Delete is left to the editing control, so rows are
            // removed only when the grid is not in edit mode.
            if (e.KeyCode != Keys.Delete || grid.IsCurrentCellInEditMode)
            {
                return;
            }
            // 後ろの行から削除し、削除していない行の番号をずらさない
            foreach (DataGridViewRow row in grid.SelectedRows.Cast<DataGridViewRow>().OrderByDescending(r => r.Index).ToList())
            {
                DataGridViewRowCancelEventArgs args = new DataGridViewRowCancelEventArgs(row);
                grid_UserDeletingRow(grid, args);
                // The row is removed only if grid_UserDeletingRow did not cancel, which keeps the
                // grid and _SalesListDatas the same length. With rows 2 and 5 selected, 5 goes
                // first, so index 2 still points at the same list entry.
                if (!args.Cancel)
                {
                    grid.Rows.Remove(row);
                }
            }
            // 選択を外し、グリッド既定の Delete キー処理では削除させない
            grid.ClearSelection();
            e.Handled = true;
        }

        /// <summary>
        /// Grid row index and _SalesListDatas index must stay equal. The entry at e.Row.Index is
        /// moved into _DeleteSalesListDatas and removed from the list before the grid drops the
        /// row. The empty new row and rows with index -1 are cancelled. Prices are recomputed once
        /// the list is shorter.
        /// </summary>
        private void grid_UserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
        {
            try
            {
                DataGridViewCell cell = grid.CurrentCell;

                if (e.Row.IsNewRow)
                {
                    e.Cancel = true;
                    return;
                }

                if (e.Row.Index == -1)
                {
                    e.Cancel = true;
                    return;
                }

                _DeleteSalesListDatas.Add(_SalesListDatas[e.Row.Index]);
                _SalesListDatas.RemoveAt(e.Row.Index);

                setUnitPrice();





            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
        }

        /// <summary>
        /// Switches the grid between two currency displays. With rbn_En checked, the amount column
        /// uses "c0" (whole currency units) and EnCultureInfo; otherwise it uses "c2" (two decimal
        /// places) and DolCultureInfo. The unit price column gets only the culture, not the format
        /// string. The rate box and button are enabled only while rbn_En is checked, and prices are
        /// recomputed afterwards.
        /// </summary>
        private void changeCurrency()
        {

            bool isEn = false;

            CultureInfo cultureInfo = null;
            string 出力桁数 = string.Empty;

            if (rbn_En.Checked)
            {
                isEn = true;
                cultureInfo = CommonConstantClass.EnCultureInfo;
                出力桁数 = "c0";
            }
            else
            {
                isEn = false;
                cultureInfo = CommonConstantClass.DolCultureInfo;
                出力桁数 = "c2";
            }


            grid.Columns[clm_Amount.Name].DefaultCellStyle.Format = 出力桁数;
            grid.Columns[clm_UnitPrice.Name].DefaultCellStyle.FormatProvider = cultureInfo;
            grid.Columns[clm_Amount.Name].DefaultCellStyle.FormatProvider = cultureInfo;


            tbx_Rate.Enabled = isEn;



            btn_Rate.Enabled = isEn;

            setUnitPrice();
        }

        /// <summary>
        /// CheckedChanged fires both when rbn_En is checked and when choosing the other button
        /// unchecks it, so every currency switch passes through here.
        /// </summary>
        private void rbn_En_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                changeCurrency();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
        }

        /// <summary>
        /// An empty rate box is refused with a message. Otherwise _isRate is set around one
        /// setUnitPrice call and reset right after it, so all other recalculations run with the
        /// flag false.
        /// </summary>
        private void btn_Rate_Click(object sender, EventArgs e)
        {
            try
            {






                if (string.IsNullOrEmpty(tbx_Rate.Text))
                {
                    ShowDefaultErrorMessageBox("為替レートが入力されていません");
                    return;
                }

                _isRate = true;

                setUnitPrice();

                _isRate = false;




            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
        }

        /// <summary>
        /// Turns Enter into a Tab step to the next control. When the form itself raises the event,
        /// Enter is left to the instruction number box, memo, grid and estimate number box. When
        /// the event comes from any other sender, Enter always steps on.
        /// </summary>
        private void SalesInputForm_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.KeyCode == Keys.Enter)
                {
                    if (sender.GetType() == this.GetType())
                    {
                        if (this.ActiveControl.Name.Equals(lbx_InstructionsNumber.Name) ||
                            this.ActiveControl.Name.Equals(txb_Memo.Name) ||
                            this.ActiveControl.Name.Equals(grid.Name) ||
                            this.ActiveControl.Name.Equals(tbx_EstimateNum.Name))
                        {
                            return;
                        }
                    }
                    ProcessTabKey(true);

                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
        }

        /// <summary>
        /// With _isClose set, the form closes with DialogResult.OK without asking. Otherwise the
        /// user confirms: Yes closes with DialogResult.Cancel and saves the PayMaster settings, and
        /// No cancels the close.
        /// </summary>
        private void SalesInputForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (_isClose)
                {
                    this.DialogResult = DialogResult.OK;
                    e.Cancel = false;
                }
                else
                {
                    DialogResult result = MessageBox.Show("売上入力画面を終了しますか？", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
                    if (result == DialogResult.Yes)
                    {
                        this.DialogResult = DialogResult.Cancel;
                        e.Cancel = false;
                        PayMaster.Properties.Settings.Default.Save();
                    }
                    else
                    {
                        e.Cancel = true;
                    }
                }



            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
        }

        /// <summary>
        /// Keeps the customer code box in step with the combo. Choosing the blank item also clears
        /// the billing controls and _MasterCustomerRegData. In both cases the billing list is
        /// rebuilt from the item's _Code and the currency formatting is applied again.
        /// </summary>
        private void cmb_CustomerName_SelectedValueChanged(object sender, EventArgs e)
        {
            CustomComboBoxItemType item = cmb_CustomerName.SelectedItem;

            if (!item.Id.Equals(CommonConstantClass._BlankCode))
            {
                tbx_CustomerCode.Text = item.Id;
            }
            else
            {
                tbx_CustomerCode.Text = string.Empty;
                dtp_BillingDate.Value = null;
                dtp_DatePayment.Value = null;
                txb_Billing.Text = string.Empty;
                cmb_Billing.ItemSelect(CommonConstantClass._BlankCode);

                _MasterCustomerRegData = null;
            }

            if (_isInstructionsNumber)
            {
                if (!_instructionsNumberData.CustomerID.Equals(item._Code))
                {
                    lbl_Customer.ForeColor = changeColor;
                }
                else
                {
                    lbl_Customer.ForeColor = beforeColor;
                }
            }


            setBillingData(int.Parse(cmb_CustomerName.SelectedItem._Code));

            changeCurrency();

        }

        /// <summary>
        /// Maps the radio state to the instruction's integer Billing field: checked is 1 and
        /// unchecked is 0, so any other stored value always shows as changed.
        /// </summary>
        private void rdb_Confirm_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (_isInstructionsNumber)
                {

                    int checkedValue = 0;

                    if (rdb_Confirm.Checked)
                    {
                        checkedValue = 1;
                    }
                    else
                    {
                        checkedValue = 0;
                    }



                    if (_instructionsNumberData.Billing != checkedValue)
                    {
                        grb_BillingConfirm.ForeColor = changeColor;
                    }
                    else
                    {
                        grb_BillingConfirm.ForeColor = beforeColor;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
        }
        /// <summary>
        /// Runs one query per instruction number and joins the results in input order. Duplicate
        /// numbers give duplicate rows, and an empty array gives an empty list. The caller owns db
        /// and must have connected it.
        /// </summary>
        private List<DataRow> get見積データ関係For指示書番号(DBAccess db, string[] SplitDatas)
        {
            List<DataRow> rows = new List<DataRow>();



            for (int i = 0; i < SplitDatas.Length; i++)
            {
                string data = SplitDatas[i];

                DataRowCollection matchedRows = db.Select見積データ関係For指示書番号(data);

                foreach (DataRow row in matchedRows)
                {
                    rows.Add(row);
                }
            }

            return rows;
        }


        /// <summary>
        /// Loads estimate data for up to ten estimate numbers, one per line, and passes the rows to
        /// Reflection. The instruction flag is cleared at the start, so label colouring stays off
        /// for this load.
        /// </summary>
        private void btn_EstimateNum_Click(object sender, EventArgs e)
        {

            DBAccess db = null;
            this._isInstructionsNumber = false;

            try
            {

                if (string.IsNullOrEmpty(tbx_EstimateNum.Text))
                {
                    ShowDefaultErrorMessageBox("見積番号を入力してください");
                    return;
                }


                // For example, "E1\r\nE2\r\n" loses its "\r" characters to become "E1\nE2\n", the
                // trailing newline is trimmed, and the split gives ["E1","E2"]. A blank line in
                // the middle stays as an empty entry and counts toward the limit of ten.
                string estimateNumText = tbx_EstimateNum.Text.Replace('\r'.ToString(), "");
                estimateNumText = estimateNumText.TrimEnd('\n');

                string[] SplitDatas = estimateNumText.Split('\n');

                if (SplitDatas.Length > 10)
                {
                    ShowDefaultErrorMessageBox("見積番号が10件を超えています。");
                    return;
                }

                db = new DBAccess(Globals.InitParam);
                db.Connect();


                List<DataRow> rows = new List<DataRow>();

                // All the numbers go to the database in one call, unlike get見積データ関係For指示書番号, which
                // queries each number separately.
                DataRowCollection matchedRows = db.Select見積データ関係For見積番号(SplitDatas);


                foreach (DataRow row in matchedRows)
                {
                    rows.Add(row);
                }


                this._isInstructionsNumber = false;

                Reflection(rows);





            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
            finally
            {
                if (db != null)
                {
                    db.Disconnect();
                }
            }





        }


        /// <summary>
        /// Appends a column's value to value as a new line unless it already appears as a line.
        /// Lines are split on each character of Environment.NewLine. With "\r\n", "A\r\nB\r\n" plus
        /// a row holding "C" becomes "A\r\nB\r\nC\r\n", while a row holding "B" leaves it
        /// unchanged. Splitting leaves empty pieces, so an empty column value always counts as
        /// present. A row whose table lacks the column returns value as given.
        /// </summary>
        private string setDataRowData(DataRow row, string columnName, string value)
        {
            if (row.Table.Columns.Contains(columnName))
            {
                string columnValue = row[columnName].ToString();
                string[] strs = value.Split(Environment.NewLine.ToCharArray());

                bool isPresent = false;

                foreach (string val in strs)
                {
                    if (val.Equals(columnValue))
                    {
                        isPresent = true;
                    }
                }

                if (!isPresent)
                {
                    value += row[columnName].ToString();
                    value += System.Environment.NewLine;
                }

            }

            return value;

        }



        #endregion
    }
}
