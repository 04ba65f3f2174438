/*
 * Truncates a string to at most a given number of Shift_JIS bytes without splitting a character.
 */
using System.Text;

namespace CommonProcessLib
{
    /// <summary>
    /// 文字列の拡張メソッド
    /// </summary>
    public static class StringExtension
    {
        /// <summary>
        /// Shift_JIS
        /// </summary>
        private static readonly Encoding ShiftJis = Encoding.GetEncoding(932);

        /// <summary>
        /// 先頭から、Shift_JIS で指定バイト数以内の文字列を返します。文字の途中では切りません。
        /// </summary>
        /// <param name="value">文字列</param>
        /// <param name="byteCount">バイト数</param>
        /// <returns>切り出した文字列</returns>
        public static string LeftB(this string value, int byteCount)
        {
            int total = 0;
            int index = 0;
            while (index < value.Length)
            {
                //サロゲートペアは1文字として数える
                int length = char.IsSurrogatePair(value, index) ? 2 : 1;
                // Bytes are added per character, or per surrogate pair. For example "あいう" with 5
                // bytes reaches 2, then 4, then 6, so it stops before う and returns "あい". A
                // byteCount of 0 or less returns an empty string.
                total += ShiftJis.GetByteCount(value.ToCharArray(index, length));
                if (total > byteCount)
                {
                    break;
                }
                index += length;
            }
            return value.Substring(0, index);
        }
    }
}
