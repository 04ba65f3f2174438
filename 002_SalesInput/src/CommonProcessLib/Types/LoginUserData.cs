namespace CommonProcessLib.Types
{
    /// <summary>
    /// ログイン中の利用者の情報
    /// </summary>
    public static class LoginUserData
    {
        /// <summary>
        /// ログインした社員
        /// </summary>
        public static StaffData StaffData { get; set; }
    }
}
