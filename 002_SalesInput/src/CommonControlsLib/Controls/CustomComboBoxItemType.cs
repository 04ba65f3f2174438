namespace CommonControlsLib.Controls
{
    /// <summary>
    /// CustomComboBox の項目
    /// </summary>
    public class CustomComboBoxItemType
    {
        #region プロパティ

        /// <summary>
        /// ID(ValueMember)
        /// </summary>
        public string Id { get; private set; }

        /// <summary>
        /// 表示名(DisplayMember)
        /// </summary>
        public string Name { get; private set; }

        /// <summary>
        /// 付随コード(顧客の項目では Id が得意先コード、_Code が顧客ID)
        /// </summary>
        public string _Code { get; private set; }

        #endregion

        #region コンストラクタ

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">ID</param>
        /// <param name="name">表示名</param>
        /// <param name="code">付随コード(省略時は null)</param>
        public CustomComboBoxItemType(string id, string name, string code = null)
        {
            Id = id;
            Name = name;
            _Code = code;
        }

        #endregion

        /// <summary>
        /// 表示名を返します。
        /// </summary>
        public override string ToString()
        {
            return Name;
        }
    }
}
