namespace CommonProcessLib.Types
{
    /// <summary>
    /// 社員マスターの社員情報
    /// </summary>
    public class StaffData
    {
        /// <summary>
        /// 社員ID
        /// </summary>
        public int 社員ID { get; set; }

        /// <summary>
        /// 氏名
        /// </summary>
        public string 氏名 { get; set; }
    }
}
