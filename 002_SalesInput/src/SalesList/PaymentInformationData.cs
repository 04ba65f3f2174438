using System;

namespace SalesList
{
    /// <summary>
    /// 金額突合せ出力用画面表示項目設定管理テーブルクラス
    /// </summary>
    public class PaymentInformationData
    {
        /// <summary>
        /// 請求情報No
        /// </summary>
        public int BillingNo;

        /// <summary>
        /// 入金日
        /// </summary>
        public DateTime PaymentDay;

        /// <summary>
        /// 入金金額
        /// </summary>
        public int DepositAmount;

        /// <summary>
        /// 備考
        /// </summary>
        public string Remarks;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public PaymentInformationData()
        {
            Clear();
        }

        /// <summary>
        /// インスタンスを初期化します
        /// </summary>
        public void Clear()
        {
            
            BillingNo = 0;
            PaymentDay = DateTime.Now;
            DepositAmount = 0;
            Remarks = string.Empty;
            
        }

    }
}
