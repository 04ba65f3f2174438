/*
 * Shows a save dialog preset with a file name and filter, and returns the chosen path through a
 * ref argument together with the dialog result.
 */
using System.Windows.Forms;

namespace CommonProcessLib
{
    /// <summary>
    /// 共通のファイルダイアログ
    /// </summary>
    public static class CommonFileDialog
    {
        /// <summary>
        /// 保存先を指定するダイアログを表示します。
        /// </summary>
        /// <param name="filePath">[output]OK の場合、選択されたファイルのパス</param>
        /// <param name="fileName">初期表示のファイル名</param>
        /// <param name="filter">ファイルの種類のフィルタ</param>
        /// <returns>ダイアログの結果</returns>
        public static DialogResult showSaveFileDialog(ref string filePath, string fileName, string filter)
        {
            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                dialog.FileName = fileName;
                dialog.Filter = filter;

                DialogResult result = dialog.ShowDialog();
                // filePath keeps the caller's value unless the user confirmed with OK, so callers
                // should check the returned result before using it.
                if (result == DialogResult.OK)
                {
                    filePath = dialog.FileName;
                }
                return result;
            }
        }
    }
}
