/*
 * Wraps a standard ComboBox so its items are read back as CustomComboBoxItemType, and adds a
 * clear-all helper and a select-by-Id helper. The four extra properties only carry designer
 * settings for the forms to read.
 */
using System.Windows.Forms;

namespace CommonControlsLib.Controls
{
    /// <summary>
    /// CustomComboBoxItemType を項目に持つコンボボックス
    /// </summary>
    public class CustomComboBox : ComboBox
    {
        #region プロパティ

        /// <summary>
        /// 選択中の項目(null で未選択)
        /// </summary>
        public new CustomComboBoxItemType SelectedItem
        {
            // The as cast yields null both when nothing is selected and when the selected object
            // is not a CustomComboBoxItemType.
            get { return base.SelectedItem as CustomComboBoxItemType; }
            set { base.SelectedItem = value; }
        }

        /// <summary>
        /// 選択必須の項目か(デザイナーの設定値を保持するのみ。選択のチェックはフォーム側で行います)
        /// </summary>
        public bool CheckOfNotSelect { get; set; }

        /// <summary>
        /// ID の列名(デザイナーの設定値を保持するのみ)
        /// </summary>
        public string IdField { get; set; }

        /// <summary>
        /// 表示名の列名(デザイナーの設定値を保持するのみ)
        /// </summary>
        public string NameField { get; set; }

        /// <summary>
        /// 項目の役割名(デザイナーの設定値を保持するのみ)
        /// </summary>
        public string Role { get; set; }

        #endregion

        #region メソッド

        /// <summary>
        /// 項目をすべて削除し、未選択にします。
        /// </summary>
        public void Clear()
        {
            Items.Clear();
            SelectedIndex = -1;
            Text = string.Empty;
        }

        /// <summary>
        /// 指定した ID の項目を選択します。該当する項目が無い場合、選択は変わりません。
        /// </summary>
        /// <param name="id">ID</param>
        public void ItemSelect(string id)
        {
            // Items is scanned in order, and the first item whose Id is equal as a string wins.
            // Objects of other types are skipped, a null id matches an item whose Id is null, and
            // with no match the current selection stays as it is.
            foreach (object obj in Items)
            {
                CustomComboBoxItemType item = obj as CustomComboBoxItemType;
                if (item != null && item.Id == id)
                {
                    SelectedItem = item;
                    return;
                }
            }
        }

        #endregion
    }
}
