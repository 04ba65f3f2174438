using System;
using System.Collections.Generic;
using CommonClassLib;
using CommonClassLib.Types.Db;
using CommonProcessLib;
using CommonProcessLib.Process;
using CommonProcessLib.Types;
using Xunit;

namespace SalesInput.Tests
{
    /// <summary>
    /// CommonProcessLib(端数処理、LeftB、社員情報の取得)のテスト
    /// </summary>
    [Collection(FormTestSupport.Globals)]
    public class ProcessTests
    {
        #region 端数処理

        /// <summary>
        /// 端数処理 0:切捨て、1:四捨五入、2:切上げ(いずれも0から見て)
        /// </summary>
        [Theory]
        [InlineData(0, 12.7, 12)]
        [InlineData(0, -12.7, -12)]
        [InlineData(1, 12.5, 13)]
        [InlineData(1, 12.4, 12)]
        [InlineData(1, -12.5, -13)]
        [InlineData(2, 12.1, 13)]
        [InlineData(2, -12.1, -13)]
        [InlineData(2, 12.0, 12)]
        [InlineData(2, 1000 * 3 * 0.1, 300)]
        public void getFraction_端数処理区分ごと(int fraction, double value, int expected)
        {
            Assert.Equal(expected, CommonConstantClass.getFraction(value, fraction));
        }

        /// <summary>
        /// 未知の端数処理区分はエラー
        /// </summary>
        [Fact]
        public void getFraction_未知の区分はエラー()
        {
            Assert.Throws<ArgumentException>(() => CommonConstantClass.getFraction(1.5, 9));
        }

        #endregion

        #region LeftB

        /// <summary>
        /// 全角は2バイト、半角カナは1バイトで数え、文字の途中では切らない
        /// </summary>
        [Theory]
        [InlineData("あいうえお", 8, "あいうえ")]
        [InlineData("あいうえお", 7, "あいう")]
        [InlineData("aあb", 2, "a")]
        [InlineData("ｱｲｳ", 2, "ｱｲ")]
        [InlineData("あい", 10, "あい")]
        public void LeftB_ShiftJISのバイト数で切る(string value, int byteCount, string expected)
        {
            Assert.Equal(expected, value.LeftB(byteCount));
        }

        #endregion

        #region 社員情報

        /// <summary>
        /// 登録された社員は氏名付きで、未登録の社員Noはメッセージ付きのエラー
        /// </summary>
        [Fact]
        [Trait("Category", "Database")]
        public void GetData_登録済みと未登録の社員No()
        {
            const int 社員No = 990001;
            FormTestSupport.UseProgramSettings();
            var accessor = Globals.Accessor.PostgreSQL;
            var key = new List<FieldValueType>
            {
                new FieldValueType(new FieldType("社員id", FieldType.fieldTypes._INTEGER, true, true, "社員ID"), 社員No),
            };

            accessor.Connect();
            try
            {
                accessor.ExcuteSql("delete from 社員マスター where 社員id = :parameter0", key);
                accessor.ExcuteSql("insert into 社員マスター (社員id, 氏名) values (:parameter0, '売上 太郎')", key);
            }
            finally
            {
                accessor.Disconnect();
            }

            try
            {
                StaffData staff = StaffInfo.GetData(社員No);
                Assert.Equal(社員No, staff.社員ID);
                Assert.Equal("売上 太郎", staff.氏名);

                Exception er = Assert.Throws<Exception>(() => StaffInfo.GetData(社員No + 1));
                Assert.Contains("社員マスターに登録されていません", er.Message);
            }
            finally
            {
                accessor.Connect();
                accessor.ExcuteSql("delete from 社員マスター where 社員id = :parameter0", key);
                accessor.Disconnect();
            }
        }

        #endregion
    }
}
