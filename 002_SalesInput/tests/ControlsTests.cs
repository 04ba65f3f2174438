/*
 * Exercises two CommonControlsLib controls through their public members: a date picker that can
 * hold no date, and a combo box that selects items by Id. Each control is created in a using
 * block, so it is disposed once its assertions finish.
 */
using System;
using CommonControlsLib.Controls;
using Xunit;

namespace SalesInput.Tests
{
    /// <summary>
    /// CommonControlsLib(日付の未入力、コンボボックスの選択)のテスト。表示が必要です(xvfb-run -a)。
    /// </summary>
    public class ControlsTests
    {
        /// <summary>
        /// null は空欄で表示され null で読み戻せ、日付を入れ直すと ValueChanged が通知される
        /// </summary>
        [Fact]
        public void CustomDateTimePicker_未入力を保持する()
        {
            using (CustomDateTimePicker picker = new CustomDateTimePicker())
            {
                //表示文字列(Text)はハンドルの作成後に書式が反映される
                Assert.NotEqual(IntPtr.Zero, picker.Handle);
                picker.CustomFormat = "yyyy/MM/dd";
                picker.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
                // Null support is switched on before null is assigned; the next test shows that
                // without it the assignment throws.
                picker.NullValueSupport = true;
                picker.Value = new DateTime(2013, 1, 15);
                int changed = 0;
                // The handler is attached after the first date is set, so only the null and the
                // re-entered date are counted, which gives 2.
                picker.ValueChanged += (s, e) => changed++;

                picker.Value = null;
                Assert.Null(picker.Value);
                // Trim allows for padding, so the check only requires that no date text is shown.
                Assert.Equal(string.Empty, picker.Text.Trim());

                picker.Value = new DateTime(2013, 1, 15);
                Assert.Equal(new DateTime(2013, 1, 15), picker.Value);
                Assert.Equal("2013/01/15", picker.Text);
                Assert.Equal(2, changed);
            }
        }

        /// <summary>
        /// NullValueSupport が false の場合は null にできない
        /// </summary>
        [Fact]
        public void CustomDateTimePicker_NullValueSupportなしはnull不可()
        {
            using (CustomDateTimePicker picker = new CustomDateTimePicker())
            {
                picker.NullValueSupport = false;
                picker.Value = new DateTime(2013, 1, 15);

                Assert.Throws<ArgumentNullException>(() => picker.Value = null);
                // The rejected null leaves the earlier date in place.
                Assert.Equal(new DateTime(2013, 1, 15), picker.Value);
            }
        }

        /// <summary>
        /// ItemSelect は Id の一致する項目を選び、一致しなければ選択を変えない。Clear で未選択になる
        /// </summary>
        [Fact]
        public void CustomComboBox_Idで選択()
        {
            using (CustomComboBox combo = new CustomComboBox())
            {
                combo.Items.Add(new CustomComboBoxItemType("0", ""));
                combo.Items.Add(new CustomComboBoxItemType("A001", "得意先A", "12"));

                // ItemSelect matches on Id, here A001, and the selected item's _Code is the third
                // constructor value, 12.
                combo.ItemSelect("A001");
                Assert.Equal("12", combo.SelectedItem._Code);
                combo.ItemSelect("B999");
                Assert.Equal("A001", combo.SelectedItem.Id);

                combo.Clear();
                Assert.Null(combo.SelectedItem);
                Assert.Empty(combo.Items);
            }
        }
    }
}
