using System;
using System.Drawing;
using System.Media;
using System.Security.Cryptography;
using System.Windows.Forms;

using Microsoft.Office.Core;
using Microsoft.Office.Interop;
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

        private static int taxWordingColIndex = 54;
        private static int taxWording1stRowIndex = 36;
        private static int taxWording2ndRowIndex = 28;

        #region フィールド
        private static string NETWORK_FILE_PATH = CommonClassLib.Globals.InitParam.NAS.GeneralAffairsPath;

        /// <summary>
        /// 該当届書の印字に関するフィールド
        /// </summary>
        private static int InvoicePrintingModelNamePosX = 4;
        private static int InvoicePrintingQuantityPosX = 33;
        private static int InvoicePrintingUnitX = 37;
        private static int InvoicePrintingUnitPriceX = 40;
        private static int InvoicePrintingAmountX = 50;
        private static int InvoicePrintingRemarksX = 60;
        private static int InvoicePrintingStartCol = 16;
        private static int InvoicePrintingStartCol2nd = 2;
        private static int RowMax1st = 18;
        private static int RowMax2nd = 24;
        private static int TotalRow1st = 34;
        private static int TotalRow2nd = 26;
        private static int AbstractCol = 8;
        private static int DiscountRow1st = TotalRow1st - 1;
        private static int DiscountRow2st = TotalRow2nd - 1;
        private static int TotalTaxCol = 33;
        private static int AmountCol = 46;
        private static int TotalAmount = 59;
        private static int AddressCol = 4;
        private static int DateCol = 36;
        private static int CustomerCodeCol = 44;
        private static int SalesCol = 53;
        private static int SlipNuCol = 61;
        private static string DELIVERY_EN_FileTemplateName = "納品書テンプレート.xls";
        private static string DELIVERY_DOL_FileTemplateName = "納品書テンプレート _English.xls";
        #endregion
    }
}
