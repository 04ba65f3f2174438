/*
 * Checks two DatType rules: the tax contained in a tax-included amount, and that DeepCopy gives a
 * SalesInputData independent of its source.
 */
using DatType;
using DatType.SalesInput;
using Xunit;

namespace SalesInput.Tests
{
    /// <summary>
    /// DatTypeの規則（消費税額の算出、明細の複製）のテスト
    /// </summary>
    public class DatTypeTests
    {
        /// <summary>
        /// 税込金額に含まれる消費税額は 金額 / 税 で、端数処理はしない
        /// </summary>
        [Fact]
        public void getAmountTax_税込金額の消費税額()
        {
            ConsumptionTaxTableData data = new ConsumptionTaxTableData();
            data.消費税 = 1.1;
            data.税率 = 0.1;
            data.税 = 11;

            // With 税 at 11, 1000 gives 1000/11, about 90.909; the last argument compares to 10
            // decimal places, so a rounded result would fail.
            Assert.Equal(1000.0 / 11.0, data.getAmountTax(1000), 10);
        }

        /// <summary>
        /// 複製を変更しても元の明細は変わらない（貼り付け、指示書読込の比較元）
        /// </summary>
        [Fact]
        public void DeepCopy_複製は元と独立()
        {
            SalesInputData original = new SalesInputData();
            original.ModelName = "レンズ";
            original.Quantity = 3;
            original.UnitPrice = 1000;
            original.UnitPriceTax = 1100;
            original.Remarks = "備考";

            SalesInputData copy = original.DeepCopy();
            Assert.NotSame(original, copy);
            Assert.Equal("レンズ", copy.ModelName);
            Assert.Equal(3, copy.Quantity);
            Assert.Equal(1100, copy.UnitPriceTax);

            // Each changed field, including UnitPrice set to null and Remarks emptied, is then
            // checked on the original, so any field shared with the copy would show.
            copy.ModelName = "カメラ";
            copy.Quantity = 5;
            copy.UnitPrice = null;
            copy.Remarks = string.Empty;

            Assert.Equal("レンズ", original.ModelName);
            Assert.Equal(3, original.Quantity);
            Assert.Equal(1000, original.UnitPrice);
            Assert.Equal("備考", original.Remarks);
        }
    }
}
