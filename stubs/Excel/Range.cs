// Stand-in for Microsoft Excel's interop assembly (Microsoft.Office.Interop.Excel), written for
// this project and backed by NPOI (HSSF, .xls); see Application.cs.
using System;
using System.Globalization;

using NPOI.HSSF.UserModel;
using NPOI.HSSF.Util;
using NPOI.SS.UserModel;
using NPOI.SS.Util;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// セル範囲（代替）。行・列は内部では 0 始まり
    /// </summary>
    public class Range
    {
        internal readonly Worksheet Worksheet;
        internal readonly int FirstRow, FirstCol, LastRow, LastCol;

        internal Range(Worksheet worksheet, int firstRow, int firstCol, int lastRow, int lastCol)
        {
            Worksheet = worksheet;
            FirstRow = firstRow;
            FirstCol = firstCol;
            LastRow = lastRow;
            LastCol = lastCol;
        }

        /// <summary>
        /// Range またはアドレス文字列（"B9" / "B9:J10"）から範囲を作る
        /// </summary>
        internal static Range Of(Worksheet worksheet, object cell)
        {
            Range range = cell as Range;
            if (range != null)
            {
                return range;
            }
            string[] parts = cell.ToString().Split(':');
            CellReference first = new CellReference(parts[0]);
            CellReference last = new CellReference(parts[parts.Length - 1]);
            return new Range(worksheet,
                Math.Min(first.Row, last.Row), Math.Min(first.Col, last.Col),
                Math.Max(first.Row, last.Row), Math.Max(first.Col, last.Col));
        }

        /// <summary>
        /// 範囲の左上を 1 行 1 列目とするセル
        /// </summary>
        public object this[object RowIndex, object ColumnIndex]
        {
            get
            {
                int row = FirstRow + Convert.ToInt32(RowIndex) - 1;
                int col = FirstCol + Convert.ToInt32(ColumnIndex) - 1;
                return new Range(Worksheet, row, col, row, col);
            }
        }

        /// <summary>
        /// 値。単一の値は範囲の全セルへ、object[,] は左上から順に書く。
        /// 文字列は Excel の入力と同じく、数値に読めるものは数値に、先頭の ' は外して文字列にする
        /// </summary>
        public object Value2
        {
            // Value2 only has a setter in this stub, so it can be written but not read, unlike
            // Excel's Value2, which also returns cell contents.
            set
            {
                object[,] values = value as object[,];
                for (int r = FirstRow; r <= LastRow; r++)
                {
                    for (int c = FirstCol; c <= LastCol; c++)
                    {
                        object cellValue = value;
                        if (values != null)
                        {
                            int i = values.GetLowerBound(0) + r - FirstRow;
                            int j = values.GetLowerBound(1) + c - FirstCol;
                            // When the array is smaller than the range, the cells beyond it are
                            // blanked here, whereas Excel fills such cells with #N/A.
                            cellValue = i <= values.GetUpperBound(0) && j <= values.GetUpperBound(1) ? values[i, j] : null;
                        }
                        SetCell(GetCell(r, c), cellValue);
                    }
                }
            }
        }

        /// <summary>塗りつぶし</summary>
        public Interior Interior
        {
            get { return new Interior(this); }
        }

        internal ICell GetCell(int r, int c)
        {
            IRow row = Worksheet.Sheet.GetRow(r) ?? Worksheet.Sheet.CreateRow(r);
            return row.GetCell(c) ?? row.CreateCell(c);
        }

        private static void SetCell(ICell cell, object value)
        {
            double number;
            string text = value as string;
            if (value == null)
            {
                cell.SetCellType(CellType.Blank);
            }
            else if (text != null && text.StartsWith("'"))
            {
                cell.SetCellValue(text.Substring(1));
            }
            else if (text != null && double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out number))
            {
                cell.SetCellValue(number);
            }
            else if (text != null)
            {
                cell.SetCellValue(text);
            }
            else if (value is bool)
            {
                cell.SetCellValue((bool)value);
            }
            else if (value is DateTime)
            {
                cell.SetCellValue((DateTime)value);
            }
            else if (value is IConvertible && !(value is char))
            {
                cell.SetCellValue(Convert.ToDouble(value, CultureInfo.InvariantCulture));
            }
            else
            {
                cell.SetCellValue(value.ToString());
            }
        }
    }

    /// <summary>
    /// 範囲の塗りつぶし（代替）
    /// </summary>
    public class Interior
    {
        private readonly Range _range;

        internal Interior(Range range)
        {
            _range = range;
        }

        /// <summary>
        /// 塗りつぶしの色（OLE 色 0x00BBGGRR）。.xls のパレットで最も近い色になる
        /// </summary>
        public object Color
        {
            // Color only has a setter in this stub, so it can be set but not read back, unlike
            // Excel's Interior.Color, which also returns the current fill colour.
            set
            {
                int ole = Convert.ToInt32(value);
                Workbook book = _range.Worksheet.Book;
                HSSFColor color = book.Hssf.GetCustomPalette().FindSimilarColor(
                    (byte)(ole & 0xFF), (byte)((ole >> 8) & 0xFF), (byte)((ole >> 16) & 0xFF));
                for (int r = _range.FirstRow; r <= _range.LastRow; r++)
                {
                    for (int c = _range.FirstCol; c <= _range.LastCol; c++)
                    {
                        ICell cell = _range.GetCell(r, c);
                        long key = ((long)cell.CellStyle.Index << 16) | (ushort)color.Indexed;
                        ICellStyle style;
                        if (!book.FillStyles.TryGetValue(key, out style))
                        {
                            style = book.Hssf.CreateCellStyle();
                            style.CloneStyleFrom(cell.CellStyle);
                            style.FillForegroundColor = color.Indexed;
                            style.FillPattern = FillPattern.SolidForeground;
                            book.FillStyles.Add(key, style);
                        }
                        cell.CellStyle = style;
                    }
                }
            }
        }
    }
}
