/*
 * Exposes the CM-mode icon by reading the embedded resource PayMaster.Resources.iconM.ico from
 * this assembly; every read of iconM opens the stream anew and returns a new Icon.
 */
namespace PayMaster.Properties
{
    /// <summary>
    /// リソースクラス
    /// アイコンは埋め込みリソース（Resources\iconM.ico）から読み込みます
    /// </summary>
    internal class Resources
    {
        /// <summary>
        /// CMモードのアイコン
        /// </summary>
        internal static System.Drawing.Icon iconM
        {
            get
            {
                using (System.IO.Stream stream = typeof(Resources).Assembly.GetManifestResourceStream("PayMaster.Resources.iconM.ico"))
                {
                    return new System.Drawing.Icon(stream);
                }
            }
        }
    }
}
