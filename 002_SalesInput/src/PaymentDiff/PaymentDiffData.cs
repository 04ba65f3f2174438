/*
 * Holds one billing customer's scheduled-payment rows and received-payment rows and flattens them
 * into a two-dimensional array for Excel columns B to J. Callers first feed rows through the two
 * add methods, then call getObjectData, whose height comes from getMaxCount. Row i pairs the i-th
 * scheduled row with the i-th received row, so insertion order alone decides which entries share a
 * line; nothing is matched by amount or date.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace PaymentDiff
{
    /// <summary>
    /// 入金金額突合せの請求先ごとの出力データ
    /// 1行ごとに入金予定情報と入金情報を横に並べます
    /// B:請求先no C:請求先名 D:会社名 E:請求日 F:入金予定日 G:請求金額 H:入金日 I:入金金額 J:備考
    /// </summary>
    public class PaymentDiffData
    {
        #region フィールド
        /// <summary>
        /// 出力列数（B～J）
        /// </summary>
        private const int ColumnCount = 9;

        /// <summary>
        /// 日付の出力形式
        /// </summary>
        private const string DateFormat = "yyyy/MM/dd";

        /// <summary>
        /// 請求先no
        /// </summary>
        public int 請求先no;

        /// <summary>
        /// 請求先名
        /// </summary>
        public string 請求先名;

        /// <summary>
        /// 会社名（最初の入金予定情報の会社名。入金情報から作成した場合は空）
        /// </summary>
        public string 会社名;

        /// <summary>
        /// 入金予定情報（Select入金予定情報の行）
        /// </summary>
        private List<DataRow> _入金予定情報 = new List<DataRow>();

        /// <summary>
        /// 入金情報（Select入金情報の行）
        /// </summary>
        private List<DataRow> _入金情報 = new List<DataRow>();
        #endregion

        #region 初期化
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="請求先no">請求先no</param>
        /// <param name="請求先名">請求先名</param>
        /// <param name="会社名">会社名</param>
        public PaymentDiffData(int 請求先no, string 請求先名, string 会社名)
        {
            this.請求先no = 請求先no;
            this.請求先名 = 請求先名;
            this.会社名 = 会社名;
        }
        #endregion

        #region 追加
        /// <summary>
        /// 入金予定情報を追加します
        /// </summary>
        /// <param name="dr">請求先no,請求先名,会社名,請求日,入金予定日,請求金額</param>
        public void add入金予定情報(DataRow dr)
        {
            // Rows are kept in arrival order, and that order alone sets which output line each one
            // lands on.
            _入金予定情報.Add(dr);
        }

        /// <summary>
        /// 入金情報を追加します
        /// </summary>
        /// <param name="dr">請求先no,請求先名,入金日,備考,入金金額</param>
        public void add入金情報(DataRow dr)
        {
            _入金情報.Add(dr);
        }
        #endregion

        #region 出力
        /// <summary>
        /// 出力行数（入金予定情報と入金情報の多い方）を取得します
        /// </summary>
        /// <returns>行数</returns>
        public int getMaxCount()
        {
            // For example, 3 scheduled rows and 1 received row give 3 lines; with no rows on
            // either side it is 0.
            return Math.Max(_入金予定情報.Count, _入金情報.Count);
        }

        /// <summary>
        /// エクセル出力用のデータ（getMaxCount行×B～Jの9列）を取得します
        /// </summary>
        /// <returns>出力データ</returns>
        public object[,] getObjectData()
        {
            int count = getMaxCount();
            // Cells not filled below stay null, so the shorter side leaves blank cells rather than
            // empty strings.
            object[,] data = new object[count, ColumnCount];

            for (int i = 0; i < count; i++)
            {
                // Columns B and C are written on every line, including lines that only carry a
                // received payment.
                data[i, 0] = this.請求先no;
                data[i, 1] = this.請求先名;

                //入金予定情報
                if (i < _入金予定情報.Count)
                {
                    DataRow dr = _入金予定情報[i];
                    // Column D comes from each scheduled row's own company name column, not from
                    // the 会社名 field.
                    data[i, 2] = dr["会社名"].ToString();
                    data[i, 3] = toDateString(dr["請求日"]);
                    data[i, 4] = toDateString(dr["入金予定日"]);
                    data[i, 5] = toAmount(dr["請求金額"]);
                }

                //入金情報
                if (i < _入金情報.Count)
                {
                    DataRow dr = _入金情報[i];
                    data[i, 6] = toDateString(dr["入金日"]);
                    data[i, 7] = toAmount(dr["入金金額"]);
                    data[i, 8] = dr["備考"].ToString();
                }
            }

            return data;
        }

        /// <summary>
        /// 日付を出力形式の文字列にします（NULLは空）
        /// </summary>
        private static string toDateString(object value)
        {
            // DBNull gives an empty string; otherwise the value is converted and formatted, and
            // the '/' in the format is replaced by the current culture's date separator.
            return value == DBNull.Value ? string.Empty : Convert.ToDateTime(value).ToString(DateFormat);
        }

        /// <summary>
        /// 金額を数値にします（明細の無い伝票の請求金額NULLは0）
        /// </summary>
        private static double toAmount(object value)
        {
            // DBNull becomes 0 and anything else is converted to double, so Excel receives numbers
            // rather than text.
            return value == DBNull.Value ? 0 : Convert.ToDouble(value);
        }
        #endregion
    }
}
