namespace DatType.MasterCustomerReg
{
    /// <summary>
    /// 請求先マスターの請求条件データクラス
    /// </summary>
    public class MasterCustomerRegData
    {
        #region フィールド
        /// <summary>
        /// 締日1（0は伝票日付のまま、未設定はnull）
        /// </summary>
        public int? CutoffDate1;

        /// <summary>
        /// 締日2（未設定はnull）
        /// </summary>
        public int? CutoffDate2;

        /// <summary>
        /// 端数処理（CommonConstantClass.getFractionの端数処理コード、未設定はnull）
        /// </summary>
        public int? Fraction;

        /// <summary>
        /// 回収予定月数
        /// </summary>
        public int? DateRecoveryMonths;

        /// <summary>
        /// 回収予定日数（0は請求日の日のまま）
        /// </summary>
        public int? DateRecoveryDay;

        /// <summary>
        /// 課税方法
        /// </summary>
        public int TaxationMethod;

        /// <summary>
        /// 税区分（請求先マスターの税率）
        /// </summary>
        public string TaxCategory;

        /// <summary>
        /// 専用伝票
        /// </summary>
        public string PrivateVoucher;

        /// <summary>
        /// 敬称（区分マスターの名称）
        /// </summary>
        public string Title;
        #endregion

        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public MasterCustomerRegData()
        {
            TaxCategory = string.Empty;
            PrivateVoucher = string.Empty;
            Title = string.Empty;
        }
        #endregion
    }
}
