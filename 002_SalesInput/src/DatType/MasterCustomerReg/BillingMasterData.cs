namespace DatType.MasterCustomerReg
{
    /// <summary>
    /// 請求先マスターの送付先データクラス（納品書の宛先）
    /// </summary>
    public class BillingMasterData
    {
        #region フィールド
        /// <summary>
        /// 郵便番号
        /// </summary>
        public string PostCode;

        /// <summary>
        /// 住所1
        /// </summary>
        public string Address1;

        /// <summary>
        /// 住所2
        /// </summary>
        public string Address2;
        #endregion
    }
}
