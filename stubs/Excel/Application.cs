// Stand-in for Microsoft Excel's interop assembly (Microsoft.Office.Interop.Excel), written for
// this project because neither Excel nor its interop package can be had here. It holds only the
// members that CommonProcessLib.ExcelOutput.ExcelObject calls, and hands the real work to NPOI
// (HSSF, .xls files). Visible and DisplayAlerts only record their flags.
using System.Collections.Generic;
using System.IO;

using NPOI.HSSF.UserModel;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// Excel アプリケーション（代替）
    /// </summary>
    public class Application
    {
        /// <summary>表示するか（フラグを記録するだけ）</summary>
        public bool Visible { get; set; }

        /// <summary>警告を表示するか（フラグを記録するだけ）</summary>
        public bool DisplayAlerts { get; set; } = true;

        /// <summary>開いているブック</summary>
        public Workbooks Workbooks { get; }

        public Application()
        {
            Workbooks = new Workbooks(this);
        }

        /// <summary>
        /// 終了する。開いているブックは保存せずに閉じる
        /// </summary>
        public void Quit()
        {
            Workbooks.Books.Clear();
        }
    }

    /// <summary>
    /// ブックの集まり（代替）
    /// </summary>
    public class Workbooks
    {
        internal readonly List<Workbook> Books = new List<Workbook>();
        private readonly Application _application;

        internal Workbooks(Application application)
        {
            _application = application;
        }

        /// <summary>
        /// .xls ファイルを開く
        /// </summary>
        public Workbook Open(string Filename)
        {
            HSSFWorkbook hssf;
            using (FileStream stream = File.OpenRead(Filename))
            {
                hssf = new HSSFWorkbook(stream);
            }
            Workbook book = new Workbook(_application, hssf, Path.GetFullPath(Filename));
            Books.Add(book);
            return book;
        }
    }
}
