/*
 * Settings type with no setting properties; one instance, created by the static initializer and
 * wrapped by ApplicationSettingsBase.Synchronized, is shared through Default.
 */
namespace PayMaster.Properties
{
    /// <summary>
    /// アプリケーション設定クラス（保存する設定項目はありません）
    /// </summary>
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        /// <summary>
        /// 既定のインスタンス
        /// </summary>
        public static Settings Default
        {
            get
            {
                return defaultInstance;
            }
        }
    }
}
