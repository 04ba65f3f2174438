namespace DatType.SalesInput
{
    /// <summary>
    /// 売上入力明細データクラス（明細グリッド1行分）
    /// </summary>
    public class SalesInputData
    {
        #region フィールド
        /// <summary>
        /// 伝票番号
        /// </summary>
        public int SlipNum;

        /// <summary>
        /// 明細区分（売上項目id、または仮登録した明細区分の表示名）
        /// </summary>
        public string MoreContent;

        /// <summary>
        /// 詳細番号（未採番の明細はnull）
        /// </summary>
        public int? MoreNum;

        /// <summary>
        /// 指示書番号
        /// </summary>
        public string InstructionsNo;

        /// <summary>
        /// 品名
        /// </summary>
        public string ModelName;

        /// <summary>
        /// 数量（未入力はnull）
        /// </summary>
        public int? Quantity;

        /// <summary>
        /// 単位（0は未選択）
        /// </summary>
        public int Unit;

        /// <summary>
        /// 単価（税抜、未入力はnull）
        /// </summary>
        public double? UnitPrice;

        /// <summary>
        /// 税込み単価（未入力はnull）
        /// </summary>
        public double? UnitPriceTax;

        /// <summary>
        /// ドル単価（為替換算前の単価）
        /// </summary>
        public double? UnitPriceDol;

        /// <summary>
        /// 金額
        /// </summary>
        public double Amount;

        /// <summary>
        /// 備考
        /// </summary>
        public string Remarks;

        /// <summary>
        /// 工程名
        /// </summary>
        public string ProcessName;

        /// <summary>
        /// 売上項目id
        /// </summary>
        public int RevenueItemId;

        /// <summary>
        /// 工程詳細no
        /// </summary>
        public int ProcessDetailsNo;

        /// <summary>
        /// 工程詳細名
        /// </summary>
        public string ProcessMoreName;
        #endregion

        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// 文字列は比較（Equals）に使われるため空文字で初期化します
        /// </summary>
        public SalesInputData()
        {
            MoreContent = string.Empty;
            InstructionsNo = string.Empty;
            ModelName = string.Empty;
            Remarks = string.Empty;
            ProcessName = string.Empty;
            ProcessMoreName = string.Empty;
        }
        #endregion

        #region 関数
        /// <summary>
        /// 複製を作成します
        /// メンバーは値型と文字列（不変）のみのため、メンバーごとの複製で元データと独立します
        /// </summary>
        /// <returns>複製した明細データ</returns>
        public SalesInputData DeepCopy()
        {
            return (SalesInputData)this.MemberwiseClone();
        }
        #endregion
    }
}
