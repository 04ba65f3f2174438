namespace DatType
{
    /// <summary>
    /// 消費税テーブルのデータクラス（伝票日付に適用される消費税）
    /// </summary>
    public class ConsumptionTaxTableData
    {
        #region フィールド
        /// <summary>
        /// 消費税（税込みにする乗数　例：1.1）
        /// </summary>
        public double 消費税;

        /// <summary>
        /// 税率（税抜金額に掛ける率　例：0.1）
        /// </summary>
        public double 税率;

        /// <summary>
        /// 税（税込金額から税額を求める除数　例：11）
        /// </summary>
        public double 税;
        #endregion

        #region 関数
        /// <summary>
        /// 税込金額に含まれる消費税額を求めます
        /// 端数処理は行いません（呼び出し側で数量を掛けた後に端数処理します）
        /// 例：税 11 のとき、1100 は 100
        /// </summary>
        /// <param name="amount">税込金額</param>
        /// <returns>消費税額</returns>
        public double getAmountTax(double amount)
        {
            return amount / 税;
        }
        #endregion
    }
}
