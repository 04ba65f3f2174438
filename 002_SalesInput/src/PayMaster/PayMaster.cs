/*
 * Main menu window that opens the sales-input and payment-reconciliation screens as modal dialogs
 * owned by this form. On load it swaps the icon and background colour when the global app mode
 * equals the CM mode constant; otherwise the designer's light blue stays. Both button handlers
 * build the child form inside a using block, so it is disposed once ShowDialog returns. Any
 * exception thrown while creating or showing that form is reported through ShowErrorDialog instead
 * of escaping the click event.
 */
using System;
using System.Windows.Forms;

namespace PayMaster
{
    /// <summary>
    /// メイン画面
    /// </summary>
    public partial class PayMaster : Form
    {
        #region 共通

        private void ShowErrorDialog(string msg)
        {
            // The caption is the application's product name, with a single OK button and the error
            // icon.
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error,
                                MessageBoxDefaultButton.Button1);
        }

        #endregion

        #region 初期化
        public PayMaster()
        {
            InitializeComponent();
        }

        /// <summary>
        /// フォームのロード完了時に呼ばれます
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void PayMaster_Load(object sender, EventArgs e)
        {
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
        }
        #endregion

        #region イベント
        /// <summary>
        /// 売上入力画面を開きます
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btn_SalesInput_Click(object sender, EventArgs e)
        {
            try
            {
                // Constructing the child form can throw as well, which is why it sits inside the
                // try.
                using (SalesInput.SalesInputForm form = new SalesInput.SalesInputForm())
                {
                    form.ShowDialog(this);
                }
            }
            catch (Exception er)
            {
                this.ShowErrorDialog(er.Message);
            }
        }

        /// <summary>
        /// 入金金額突合せ画面を開きます
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btn_PaymentDiff_Click(object sender, EventArgs e)
        {
            try
            {
                using (PaymentDiff.PaymentDiffForm form = new PaymentDiff.PaymentDiffForm())
                {
                    form.ShowDialog(this);
                }
            }
            catch (Exception er)
            {
                this.ShowErrorDialog(er.Message);
            }
        }
        #endregion
    }
}
