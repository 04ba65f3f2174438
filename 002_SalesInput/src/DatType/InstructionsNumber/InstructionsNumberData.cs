using System;
using System.Collections.Generic;
using DatType.SalesInput;

namespace DatType.InstructionsNumber
{
    /// <summary>
    /// 見積番号・指示書番号から読み込んだ値（変更箇所の強調表示の比較元）
    /// </summary>
    public class InstructionsNumberData
    {
        #region フィールド
        /// <summary>
        /// 顧客コード（得意先コード）
        /// </summary>
        public string CustomerID;

        /// <summary>
        /// 請求先no
        /// </summary>
        public string BillingID;

        /// <summary>
        /// 営業担当者
        /// </summary>
        public string SalesRepresentative;

        /// <summary>
        /// 課税方法
        /// </summary>
        public string TaxationMethod;

        /// <summary>
        /// 税区分
        /// </summary>
        public string TaxCategory;

        /// <summary>
        /// 指示書番号（カンマ区切り）
        /// </summary>
        public string InstructionsNumber;

        /// <summary>
        /// メモ
        /// </summary>
        public string Memo;

        /// <summary>
        /// 値引
        /// </summary>
        public string Discount;

        /// <summary>
        /// 伝票日付
        /// </summary>
        public DateTime? DocumentDate;

        /// <summary>
        /// 請求日
        /// </summary>
        public DateTime? BillingDate;

        /// <summary>
        /// 入金予定日
        /// </summary>
        public DateTime? DatePayment;

        /// <summary>
        /// 請求確定（1:確定、0:未確定）
        /// </summary>
        public int Billing;

        /// <summary>
        /// 登録状態（1:原価登録、0:お客様登録、未設定はnull）
        /// </summary>
        public int? RegistrationStatus;

        /// <summary>
        /// 送付状態（1:送付、0:未送付、未設定はnull）
        /// </summary>
        public int? sendStatus;

        /// <summary>
        /// 読み込んだ明細（明細グリッドと同じ並び）
        /// </summary>
        public List<SalesInputData> salesListDatas;
        #endregion

        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// 文字列は比較（Equals）に使われるため空文字で初期化します
        /// </summary>
        public InstructionsNumberData()
        {
            CustomerID = string.Empty;
            BillingID = string.Empty;
            SalesRepresentative = string.Empty;
            TaxationMethod = string.Empty;
            TaxCategory = string.Empty;
            InstructionsNumber = string.Empty;
            Memo = string.Empty;
            Discount = string.Empty;
            salesListDatas = new List<SalesInputData>();
        }
        #endregion
    }
}
