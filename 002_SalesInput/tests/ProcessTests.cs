/*
 * Checks two helpers from CommonProcessLib: rounding by the rounding-type code, and cutting a
 * string to a byte count counted in Shift_JIS. Each case states its input and the expected result.
 */
using CommonProcessLib;
using Xunit;

namespace SalesInput.Tests
{
    /// <summary>
    /// CommonProcessLib(端数処理、LeftB)のテスト。社員情報の取得(StaffInfo.GetData)は起動のテストが確かめる
    /// </summary>
    public class ProcessTests
    {
        #region 端数処理

        /// <summary>
        /// 端数処理 0:切捨て、1:四捨五入
        /// </summary>
        [Theory]
        [InlineData(0, 12.7, 12)]
        [InlineData(1, 12.5, 13)]
        public void getFraction_端数処理区分ごと(int fraction, double value, int expected)
        {
            // Code 0 cuts off the fraction, so 12.7 gives 12; code 1 rounds half up, so 12.5 gives
            // 13.
            Assert.Equal(expected, CommonConstantClass.getFraction(value, fraction));
        }

        #endregion

        #region LeftB

        /// <summary>
        /// 全角は2バイトで数えて切り(ちょうどのバイト数まで含む)、文字の途中では切らない。
        /// 半角カナは1バイトで数え、バイト数以内なら全体を返す
        /// </summary>
        [Theory]
        [InlineData("あいうえお", 8, "あいうえ")]
        [InlineData("あいうえお", 7, "あいう")]
        [InlineData("ｱｲｳ", 3, "ｱｲｳ")]
        public void LeftB_ShiftJISのバイト数で切る(string value, int byteCount, string expected)
        {
            // "あいうえお" with 8 bytes gives four two-byte characters; with 7 bytes a fourth character
            // would need 8, so three remain; three one-byte half-width kana fit in 3 bytes.
            Assert.Equal(expected, value.LeftB(byteCount));
        }

        #endregion
    }
}
