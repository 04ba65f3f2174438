/*
 * Holds the settings the other parts of SalesInputForm share. These are the insert-or-update
 * screen mode, the four unit price patterns, the label colors that mark edits against a loaded
 * instruction, the amount display formats, and fixed cell positions for writing items, totals and
 * header data into an Excel sheet.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Excel = Microsoft.Office.Interop.Excel;

namespace SalesInput
{
    public partial class SalesInputForm : Form
    {
        #region 列挙
        /// <summary>
        /// 画面タイプ
        /// </summary>
        private enum SalesInputFormType
        {
            /// <summary>
            /// 新規登録
            /// </summary>
            SalesInputFormType_Insert,
            /// <summary>
            /// 更新登録
            /// </summary>
            SalesInputFormType_UpData,
        }
        /// <summary>
        /// setUnitPrice picks the pattern: method 2 gives A, method 3 gives C, and method 1 gives
        /// B, D or C for tax category 1, 2 or 3.
        /// </summary>
        private enum _UnitPriceType
        {
            /// <summary>
            /// Aパターン
            /// </summary>
            UnitPriceTypeA,
            /// <summary>
            /// Bパターン
            /// </summary>
            UnitPriceTypeB,
            /// <summary>
            /// Cパターン　※サマリー出力
            /// </summary>
            UnitPriceTypeC,
            /// <summary>
            /// Dパターン　※サマリー出力
            /// </summary>
            UnitPriceTypeD
        }
        #endregion 列挙

        /// <summary>
        /// Handlers set a label to changeColor when its field differs from the loaded instruction,
        /// and back to beforeColor otherwise.
        /// </summary>
        private static Color changeColor = Color.Red;
        private static Color beforeColor = Color.Black;
        private static Color beforeCellColor = Color.White;

        static int OtherCode = 14;

        /// <summary>
        /// 単価の表示形式：小数2桁
        /// </summary>
        private static string clmUnitPriceDefaultCellStyleFormat_EnDouble = "C2";

        /// <summary>
        /// 入金日を追加した日
        /// </summary>
        static DateTime Threshold_Date_Entry = new DateTime(2013, 3, 27);


        /// <summary>
        /// 英語形式用金額表示形式　\ 123,456
        /// </summary>
        private static string EnStringFormat = "\\ {0:#,0}";

        /// <summary>
        /// ドル形式用金額表示形式　$ 123,456.00
        /// </summary>
        private static string DolStringFormat = "$ {0:#,0.00}";

        private int taxWordingColIndex = 54;
        private int taxWording1stRowIndex = 36;
        private int taxWording2ndRowIndex = 28;

        #region フィールド
        /// <summary>
        /// Static initializer, so Globals.InitParam must be loaded before the form type is first
        /// used, or type initialization fails.
        /// </summary>
        private static string NETWORK_FILE_PATH = CommonClassLib.Globals.InitParam.NAS.GeneralAffairsPath;

        /// <summary>
        /// 該当届書の印字に関するフィールド
        /// </summary>
        private int InvoicePrintingModelNamePosX = 4;
        private int InvoicePrintingQuantityPosX = 33;
        private int InvoicePrintingUnitX = 37;
        private int InvoicePrintingUnitPriceX = 40;
        private int InvoicePrintingAmountX = 50;
        private int InvoicePrintingRemarksX = 60;
        private int InvoicePrintingStartRow = 16;
        private int InvoicePrintingStartRow2nd = 2;
        /// <summary>
        /// Item rows start at row 16 on the first sheet and row 2 on later ones. Adding these
        /// limits gives 16 + 18 = 34 and 2 + 24 = 26, the total rows below.
        /// </summary>
        private int RowMax1st = 18;
        private int RowMax2nd = 24;
        private int TotalRow1st = 34;
        private int TotalRow2nd = 26;
        private int AbstractCol = 8;
        /// <summary>
        /// The discount sits one row above the total: row 33 on the first sheet, row 25 on later
        /// ones.
        /// </summary>
        private int DiscountRow1st { get { return TotalRow1st - 1; } }
        private int DiscountRow2nd { get { return TotalRow2nd - 1; } }
        private int TotalTaxCol = 33;
        private int AmountCol = 46;
        private int TotalAmountCol = 59;
        private int AddressCol = 4;
        private int DateCol = 36;
        private int CustomerCodeCol = 44;
        private int SalesCol = 53;
        private int SlipNumCol = 61;
        private static string DELIVERY_EN_FileTemplateName = "納品書テンプレート.xls";
        private static string DELIVERY_DOL_FileTemplateName = "納品書テンプレート _English.xls";
        #endregion
    }
}
