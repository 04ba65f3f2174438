/*
 * Drives an Excel instance through COM interop to fill in a workbook opened from a path. The
 * constructor starts Excel and opens the book, and every write goes to the sheet held in _xlSheet.
 * The sheet methods replace that sheet whenever copying, deleting or activating changes the
 * target. Each COM object is kept in its own field so Release can free them one by one; callers
 * finish with ExcelSave and then Release.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

using Excel = Microsoft.Office.Interop.Excel;

namespace CommonProcessLib.ExcelOutput
{
    /// <summary>
    /// エクセル操作クラス
    /// 一つのブックを開き、アクティブなシートへ書き込む
    /// </summary>
    public class ExcelObject
    {
        #region 定数
        /// <summary>
        /// 一行おきの行の塗りつぶし色
        /// </summary>
        private static readonly Color LINE_COLOR = Color.FromArgb(204, 255, 255);
        #endregion

        #region フィールド
        /// <summary>
        /// Application, Workbooks, Workbook and Sheets are kept as separate references so each can
        /// be passed to ReleaseComObject. Release sets all of them back to null.
        /// </summary>
        private Excel.Application _xlApp = null;
        private Excel.Workbooks _xlBooks = null;
        private Excel.Workbook _xlBook = null;
        private Excel.Sheets _xlSheets = null;
        /// <summary>
        /// 操作対象（アクティブ）のシート
        /// </summary>
        private Excel.Worksheet _xlSheet = null;
        /// <summary>
        /// SetLine の呼び出し回数（一行おきの判定用）
        /// </summary>
        private int _lineCount = 0;
        #endregion

        #region 初期化
        /// <summary>
        /// エクセルを起動し、ブックを開く
        /// </summary>
        /// <param name="isVisible">エクセルを表示するか</param>
        /// <param name="isDisplayAlerts">エクセルの警告（シート削除の確認など）を表示するか</param>
        /// <param name="filePath">開くブックのパス</param>
        public ExcelObject(bool isVisible, bool isDisplayAlerts, string filePath)
        {
            try
            {
                _xlApp = new Excel.Application();
                _xlApp.Visible = isVisible;
                _xlApp.DisplayAlerts = isDisplayAlerts;

                _xlBooks = _xlApp.Workbooks;
                _xlBook = _xlBooks.Open(filePath);
                _xlSheets = _xlBook.Worksheets;
                _xlSheet = (Excel.Worksheet)_xlBook.ActiveSheet;
            }
            catch
            {
                //起動したエクセルを残さない
                CloseBook();
                // Excel is hidden before Release because Release quits the application only when
                // it is not visible, so a failed open does not leave a visible Excel running.
                if (_xlApp != null)
                {
                    _xlApp.Visible = false;
                }
                Release();
                throw;
            }
        }
        #endregion

        #region セル操作
        /// <summary>
        /// 範囲に値を設定する
        /// </summary>
        /// <param name="fromRange">開始セル（例 "B9"）</param>
        /// <param name="toRange">終了セル（例 "J9"）</param>
        /// <param name="value">値（範囲の全セルに設定）、または object[,]（左上から順に設定）</param>
        public void setRangeValue(string fromRange, string toRange, object value)
        {
            Excel.Range range = _xlSheet.get_Range(fromRange, toRange);
            range.Value2 = value;
        }

        /// <summary>
        /// 行のスタイルを設定する
        /// 一行おき（2回目、4回目…の呼び出し）に範囲を塗りつぶす
        /// </summary>
        /// <param name="fromRange">開始セル</param>
        /// <param name="toRange">終了セル</param>
        public void SetLine(string fromRange, string toRange)
        {
            // The counter counts calls, not rows: the first call leaves its range plain, the
            // second fills it, and so on. It is never reset, so all SetLine calls on one object
            // share one alternation.
            _lineCount++;
            if (_lineCount % 2 == 0)
            {
                Excel.Range range = _xlSheet.get_Range(fromRange, toRange);
                // Interior.Color expects an OLE color value, so the RGB color is converted with
                // ColorTranslator.ToOle.
                range.Interior.Color = ColorTranslator.ToOle(LINE_COLOR);
            }
        }

        /// <summary>
        /// 範囲に文字列を設定する（行・列は 1 始まり）
        /// </summary>
        /// <param name="fromCol">開始列</param>
        /// <param name="fromRow">開始行</param>
        /// <param name="toCol">終了列</param>
        /// <param name="toRow">終了行</param>
        /// <param name="text">文字列（先頭の ' は文字列として扱う指定）</param>
        public void SetTextForRange(int fromCol, int fromRow, int toCol, int toRow, string text)
        {
            // Cells takes the row before the column, while this method takes the column first; for
            // example (2, 9, 10, 9) addresses B9:J9.
            Excel.Range fromCell = (Excel.Range)_xlSheet.Cells[fromRow, fromCol];
            Excel.Range toCell = (Excel.Range)_xlSheet.Cells[toRow, toCol];
            Excel.Range range = _xlSheet.get_Range(fromCell, toCell);
            range.Value2 = text;
        }
        #endregion

        #region シート操作
        /// <summary>
        /// 指定番号のシートをコピーし、一つ前のシートの後ろに置く
        /// コピーしたシートがアクティブ（操作対象）になる
        /// </summary>
        /// <param name="sheetNo">コピーするシートの番号（2 以上、1 始まり）</param>
        public void ExcelSheetCopy(int sheetNo)
        {
            // sheetNo − 1 must be at least 1. The copy lands at position sheetNo and the source
            // moves to sheetNo + 1, so a second call with the same number copies that copy.
            Excel.Worksheet source = (Excel.Worksheet)_xlSheets[sheetNo];
            Excel.Worksheet after = (Excel.Worksheet)_xlSheets[sheetNo - 1];
            source.Copy(After: after);
            // Reading ActiveSheet right after the copy is how the new sheet becomes the write
            // target.
            _xlSheet = (Excel.Worksheet)_xlBook.ActiveSheet;
        }

        /// <summary>
        /// アクティブなシートの名前を設定する
        /// </summary>
        /// <param name="sheetName">シート名</param>
        public void SetSheetName(string sheetName)
        {
            _xlSheet.Name = sheetName;
        }

        /// <summary>
        /// 指定名のシートを削除する
        /// </summary>
        /// <param name="sheetName">シート名</param>
        public void DeleteSheet(string sheetName)
        {
            Excel.Worksheet sheet = (Excel.Worksheet)_xlSheets[sheetName];
            sheet.Delete();
            // _xlSheet is taken from ActiveSheet again, so later writes do not target the removed
            // sheet.
            _xlSheet = (Excel.Worksheet)_xlBook.ActiveSheet;
        }

        /// <summary>
        /// シート数を取得する
        /// </summary>
        /// <returns>シート数</returns>
        public int getSheetCount()
        {
            return _xlSheets.Count;
        }

        /// <summary>
        /// 指定番号のシートをアクティブ（操作対象）にする
        /// </summary>
        /// <param name="sheetNo">シートの番号（1 始まり）</param>
        public void ActivateSheet(int sheetNo)
        {
            _xlSheet = (Excel.Worksheet)_xlSheets[sheetNo];
            _xlSheet.Activate();
        }

        /// <summary>
        /// アクティブなシートを保護する
        /// </summary>
        /// <param name="password">パスワード。空のときは初期化ファイルの NAS.ExcelPassWord（読込前はパスワードなし）</param>
        public void setSheetProtection(string password)
        {
            // An empty password falls back to the configured Excel password only once the init
            // file has been loaded. Otherwise the given value is passed to Protect unchanged.
            if (string.IsNullOrEmpty(password) && CommonClassLib.Globals.InitParam != null)
            {
                password = CommonClassLib.Globals.InitParam.NAS.ExcelPassWord;
            }
            _xlSheet.Protect(password);
        }
        #endregion

        #region ブック操作
        /// <summary>
        /// ブックを上書き保存する
        /// </summary>
        public void ExcelSave()
        {
            _xlBook.Save();
        }

        /// <summary>
        /// エクセルの表示・非表示を切り替える
        /// </summary>
        /// <param name="isVisible">表示するか</param>
        public void Visible(bool isVisible)
        {
            _xlApp.Visible = isVisible;
        }

        /// <summary>
        /// ブックを保存せずに閉じる
        /// </summary>
        public void CloseBook()
        {
            if (_xlBook != null)
            {
                // Close(false) discards unsaved changes, so ExcelSave must come first. The fields
                // are nulled so a second CloseBook, or the later Release, does not release them
                // again.
                _xlBook.Close(false);
                ReleaseObject(_xlSheet);
                ReleaseObject(_xlSheets);
                ReleaseObject(_xlBook);
                _xlSheet = null;
                _xlSheets = null;
                _xlBook = null;
            }
        }

        /// <summary>
        /// エクセルを解放する
        /// 表示していないエクセルはブックを閉じて終了する（表示中は利用者に任せる）
        /// </summary>
        public void Release()
        {
            // Quit runs before the references below are released because it needs the live
            // application object. After Release every field is null and the object can no longer
            // be used.
            if (_xlApp != null && !_xlApp.Visible)
            {
                CloseBook();
                _xlApp.Quit();
            }
            ReleaseObject(_xlSheet);
            ReleaseObject(_xlSheets);
            ReleaseObject(_xlBook);
            ReleaseObject(_xlBooks);
            ReleaseObject(_xlApp);
            _xlSheet = null;
            _xlSheets = null;
            _xlBook = null;
            _xlBooks = null;
            _xlApp = null;
        }

        /// <summary>
        /// COM オブジェクトを解放する
        /// </summary>
        private static void ReleaseObject(object obj)
        {
            // The check lets Release pass fields that were never set or were already cleared.
            if (obj != null && Marshal.IsComObject(obj))
            {
                Marshal.ReleaseComObject(obj);
            }
        }
        #endregion
    }
}
