// Stand-in for Microsoft Excel's interop assembly (Microsoft.Office.Interop.Excel), written for
// this project and backed by NPOI (HSSF, .xls); see Application.cs.
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// ブック（代替）
    /// </summary>
    public class Workbook
    {
        internal readonly HSSFWorkbook Hssf;
        internal readonly Dictionary<long, ICellStyle> FillStyles = new Dictionary<long, ICellStyle>();
        private readonly Application _application;
        private readonly string _path;

        internal Workbook(Application application, HSSFWorkbook hssf, string path)
        {
            _application = application;
            Hssf = hssf;
            _path = path;
        }

        /// <summary>ワークシートの集まり</summary>
        public Sheets Worksheets
        {
            get { return new Sheets(this); }
        }

        /// <summary>アクティブなシート</summary>
        public object ActiveSheet
        {
            get { return new Worksheet(this, Hssf.GetSheetAt(Hssf.ActiveSheetIndex)); }
        }

        /// <summary>
        /// 開いたファイルに上書き保存する
        /// </summary>
        public void Save()
        {
            using (FileStream stream = new FileStream(_path, FileMode.Create, FileAccess.Write))
            {
                Hssf.Write(stream);
            }
        }

        /// <summary>
        /// 閉じる。SaveChanges が true のときは保存してから閉じる
        /// </summary>
        public void Close(object SaveChanges = null)
        {
            // If SaveChanges is omitted, this stub closes without saving and without asking,
            // whereas Excel prompts the user to save a changed workbook.
            if (SaveChanges is bool && (bool)SaveChanges)
            {
                Save();
            }
            _application.Workbooks.Books.Remove(this);
        }
    }

    /// <summary>
    /// シートの集まり（代替）
    /// </summary>
    public class Sheets
    {
        private readonly Workbook _book;

        internal Sheets(Workbook book)
        {
            _book = book;
        }

        /// <summary>シート数</summary>
        public int Count
        {
            get { return _book.Hssf.NumberOfSheets; }
        }

        /// <summary>
        /// 1 から始まる番号、またはシート名でシートを返す
        /// </summary>
        public object this[object Index]
        {
            get
            {
                string name = Index as string;
                ISheet sheet = name != null ? _book.Hssf.GetSheet(name) : null;
                if (name == null)
                {
                    int number = Convert.ToInt32(Index);
                    if (number >= 1 && number <= Count)
                    {
                        sheet = _book.Hssf.GetSheetAt(number - 1);
                    }
                }
                if (sheet == null)
                {
                    // A sheet number or name that is not found raises ArgumentException in this
                    // stub, whereas Excel raises a COMException.
                    throw new ArgumentException("シートがありません: " + Index);
                }
                return new Worksheet(_book, sheet);
            }
        }
    }

    /// <summary>
    /// ワークシート（代替）
    /// </summary>
    public class Worksheet
    {
        internal readonly Workbook Book;
        internal readonly ISheet Sheet;

        internal Worksheet(Workbook book, ISheet sheet)
        {
            Book = book;
            Sheet = sheet;
        }

        private int Index
        {
            get { return Book.Hssf.GetSheetIndex(Sheet); }
        }

        /// <summary>シート名</summary>
        public string Name
        {
            get { return Sheet.SheetName; }
            set { Book.Hssf.SetSheetName(Index, value); }
        }

        /// <summary>シートの全セル</summary>
        public Range Cells
        {
            get { return new Range(this, 0, 0, 65535, 255); }
        }

        /// <summary>
        /// Cell1 から Cell2 までの範囲（アドレス文字列 "B9" / "B9:J10" または Range）
        /// </summary>
        public Range get_Range(object Cell1, object Cell2 = null)
        {
            Range first = Range.Of(this, Cell1);
            if (Cell2 == null || Cell2 == Missing.Value)
            {
                return first;
            }
            Range second = Range.Of(this, Cell2);
            return new Range(this,
                Math.Min(first.FirstRow, second.FirstRow), Math.Min(first.FirstCol, second.FirstCol),
                Math.Max(first.LastRow, second.LastRow), Math.Max(first.LastCol, second.LastCol));
        }

        /// <summary>
        /// シートをコピーし、Before の前または After の後に置く。コピーは Excel と同じく
        /// 「名前 (2)」の形で名付けられ、アクティブになる
        /// </summary>
        public void Copy(object Before = null, object After = null)
        {
            Worksheet before = Before as Worksheet;
            Worksheet after = After as Worksheet;
            if (before == null && after == null)
            {
                // Excel copies the sheet into a new workbook when neither Before nor After is
                // given, but this stub throws instead.
                throw new NotSupportedException("コピー先のシートを指定して下さい。");
            }
            int position = after != null ? after.Index + 1 : before.Index;
            ISheet copy = Book.Hssf.CloneSheet(Index);
            Book.Hssf.SetSheetOrder(copy.SheetName, position);
            new Worksheet(Book, copy).Activate();
        }

        /// <summary>
        /// シートを削除する。アクティブなシートを削除したときは次のシートがアクティブになる
        /// </summary>
        public void Delete()
        {
            HSSFWorkbook hssf = Book.Hssf;
            if (hssf.NumberOfSheets == 1)
            {
                throw new InvalidOperationException("最後のシートは削除できません。");
            }
            int index = Index;
            ISheet active = hssf.GetSheetAt(hssf.ActiveSheetIndex);
            hssf.RemoveSheetAt(index);
            int next = active == Sheet ? Math.Min(index, hssf.NumberOfSheets - 1) : hssf.GetSheetIndex(active);
            hssf.SetActiveSheet(next);
            hssf.SetSelectedTab(next);
        }

        /// <summary>
        /// アクティブにする
        /// </summary>
        public void Activate()
        {
            Book.Hssf.SetActiveSheet(Index);
            Book.Hssf.SetSelectedTab(Index);
        }

        /// <summary>
        /// シートを保護する（Password が null のときはパスワードなし）
        /// </summary>
        public void Protect(object Password = null)
        {
            Sheet.ProtectSheet(Password == null || Password == Missing.Value ? string.Empty : Password.ToString());
        }
    }
}
