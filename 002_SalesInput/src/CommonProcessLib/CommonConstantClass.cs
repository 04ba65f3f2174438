/*
 * Holds shared business constants: blank combo item values, category ids, the CM mode color, yen
 * and dollar cultures and a local output path. It also holds small helpers that round an amount to
 * an integer by a billing party's fraction kind, rewrite commas and company abbreviations, and
 * find the April-start fiscal year. All members are static and keep no state.
 */
using System;
using System.Drawing;
using System.Globalization;
using CommonClassLib;

namespace CommonProcessLib
{
    /// <summary>
    /// 業務共通の定数と処理
    /// </summary>
    public static class CommonConstantClass
    {
        #region コンボボックス

        /// <summary>
        /// 未選択項目のID(数値として読める値。単位の 0 は「単位なし」と同じ)
        /// </summary>
        public const string _BlankCode = "0";

        /// <summary>
        /// 未選択項目の表示名
        /// </summary>
        public const string _BlankName = "";

        #endregion

        #region 区分マスター

        /// <summary>
        /// 区分マスターの区分id:敬称
        /// </summary>
        public const int 区分コード_敬称 = 1;

        /// <summary>
        /// 区分マスターの区分id:税区分(区分コードが税区分の Id 1～3)
        /// </summary>
        public const int 区分id_税区分 = 2;

        /// <summary>
        /// 区分マスターの区分id:課税方法(区分コードが課税方法の Id 1～3)
        /// </summary>
        public const int 区分id_課税方法 = 3;

        /// <summary>
        /// 区分マスターの区分id:単位(区分コードが明細の単位)
        /// </summary>
        public const int 区分id_単位 = 4;

        #endregion

        #region 実行モード

        /// <summary>
        /// 実行モード(設定ファイル mode/AppMode):CM
        /// </summary>
        public const string APP_MODE_CM = "CM";

        /// <summary>
        /// CMモードのフォーム背景色
        /// </summary>
        public static readonly Color CM_FORM_COLOR = Color.LightPink;

        #endregion

        #region 通貨

        /// <summary>
        /// 円建ての書式(ja-JP)
        /// </summary>
        public static readonly CultureInfo EnCultureInfo = CultureInfo.GetCultureInfo("ja-JP");

        /// <summary>
        /// ドル建ての書式(en-US)
        /// </summary>
        public static readonly CultureInfo DolCultureInfo = CultureInfo.GetCultureInfo("en-US");

        #endregion

        #region 出力先

        /// <summary>
        /// NAS が無い場合の納品書のローカル出力先(カレントフォルダからのパス。前後に区切りを含む)
        /// </summary>
        public const string LOCAL_DIRECTORY_SLIP_PATH = @"\OutPutDir\納品書\";

        #endregion

        #region 端数処理

        /// <summary>
        /// 請求先の端数処理区分(IFractionProcessingKind と同じ値。0:切捨て、1:四捨五入)にそって小数点以下を処理します。
        /// </summary>
        /// <param name="value">値</param>
        /// <param name="fraction">端数処理区分</param>
        /// <returns>整数にした値</returns>
        public static int getFraction(double value, int fraction)
        {
            // The double goes through decimal so the fraction rule is applied with zero decimal
            // places. Converting NaN, infinity, a value beyond decimal range, or a result beyond
            // int range throws OverflowException.
            return (int)OriginalMath.FractionProcessing((decimal)value, 0, (IFractionProcessingKind.FractionProcessingKind)fraction);
        }

        #endregion

        #region 文字列

        /// <summary>
        /// 会社の略称と正式名称
        /// </summary>
        private static readonly string[,] CompanyAcronyms =
        {
            { "(株)", "株式会社" }, { "（株）", "株式会社" }, { "㈱", "株式会社" },
            { "(有)", "有限会社" }, { "（有）", "有限会社" }, { "㈲", "有限会社" },
            { "(同)", "合同会社" }, { "（同）", "合同会社" },
            { "(資)", "合資会社" }, { "（資）", "合資会社" },
            { "(名)", "合名会社" }, { "（名）", "合名会社" },
        };

        /// <summary>
        /// 金額の桁区切りの半角カンマを全角カンマに置き換えます。
        /// Excel が文字列を数値に変えずに、記号と桁区切りを書いたとおりに表示するためです。
        /// </summary>
        /// <param name="value">書式化した金額</param>
        /// <returns>置き換えた文字列</returns>
        public static string ReplaceComma(string value)
        {
            // For example "¥1,234,000" becomes "¥1，234，000". Other characters are left as they
            // are.
            return value.Replace(",", "，");
        }

        /// <summary>
        /// 会社名の略称((株)、㈱ など)を正式名称(株式会社 など)に置き換えます。
        /// </summary>
        /// <param name="name">会社名</param>
        /// <returns>置き換えた会社名</returns>
        public static string changeCompanyAcronym(string name)
        {
            // Rows are applied in table order, and each Replace changes every occurrence, so
            // "(株)ABC（有）" becomes "株式会社ABC有限会社". Half-width and full-width parentheses and the
            // single-character forms are listed separately because Replace matches exact
            // characters. A null name throws.
            for (int i = 0; i < CompanyAcronyms.GetLength(0); i++)
            {
                name = name.Replace(CompanyAcronyms[i, 0], CompanyAcronyms[i, 1]);
            }
            return name;
        }

        #endregion

        #region 日付

        /// <summary>
        /// 年度(4月始まり)を返します。1～3月は前年の年度です。
        /// </summary>
        /// <param name="targetDate">対象日</param>
        /// <returns>年度</returns>
        public static int getTargetDateYear(DateTime targetDate)
        {
            // January to March belong to the previous fiscal year: month 3 of year Y returns Y −
            // 1, while month 4 of year Y returns Y.
            if (targetDate.Month < 4)
            {
                return targetDate.Year - 1;
            }
            return targetDate.Year;
        }

        #endregion
    }
}
