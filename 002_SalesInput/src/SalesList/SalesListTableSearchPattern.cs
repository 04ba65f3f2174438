using System;

namespace SalesList
{
    public class SalesListTableSearchPattern
    {
        public Nullable<int> パターンid; //		int		NULL,
        public string パターン名称; //      varchar(64) NULL
        public Nullable<int> 納品書no; //			int		NULL,
        public string 見積番号; //    varchar(50) NULL,
        public Nullable<int> 請求先; //		int		NULL,
        public Nullable<int> 納品書発行日開始加減値; // int NULL,
        public Nullable<int> 納品書発行日開始月; //  int	NULL,
        public Nullable<int> 納品書発行日開始日; //	int	NULL,
        public Nullable<int> 納品書発行日終了加減値; // int NULL,
        public Nullable<int> 納品書発行日終了月; //  int	NULL,
        public Nullable<int> 納品書発行日終了日; //	int	NULL,
        public Nullable<int> 請求予定日開始加減値; // int NULL,
        public Nullable<int> 請求予定日開始月; //  int	NULL,
        public Nullable<int> 請求予定日開始日; //	int	NULL,
        public Nullable<int> 請求予定日終了加減値; // int NULL,
        public Nullable<int> 請求予定日終了月; //  int	NULL,
        public Nullable<int> 請求予定日終了日; //	int	NULL,
        public Nullable<int> 入金予定日開始加減値; // int NULL,
        public Nullable<int> 入金予定日開始月; //  int	NULL,
        public Nullable<int> 入金予定日開始日; //	int	NULL,
        public Nullable<int> 入金予定日終了加減値; // int NULL,
        public Nullable<int> 入金予定日終了月; //  int	NULL,
        public Nullable<int> 入金予定日終了日; //	int	NULL,
        public string 指示書番号; //	varchar(50) NULL,
        public Nullable<int> 請求書番号; //		int		NULL,
        public string 納品書発行状態; //    char(1) NULL,
        public string 請求書発行; //        char(1) NULL,
        public string 削除済みを含める; //    char(1) NULL,
        public string 専用伝票; //        char(1) NULL,
        public string 通貨;//        char(1) NULL,

        //検索パターン格納用
        /// <summary>
        /// 新規作成用のコンストラクタ
        /// </summary>
        public SalesListTableSearchPattern()
        {
            Clear();
        }

        //一旦リセット
        public void Clear()
        {
            パターンid = null;
            パターン名称 = null;
            納品書no = null;
            見積番号 = null;
            請求先 = null;
            納品書発行日開始加減値 = null;
            納品書発行日開始月 = null;
            納品書発行日開始日 = null;
            納品書発行日終了加減値 = null;
            納品書発行日終了月 = null;
            納品書発行日終了日 = null;
            請求予定日開始加減値 = null;
            請求予定日開始月 = null;
            請求予定日開始日 = null;
            請求予定日終了加減値 = null;
            請求予定日終了月 = null;
            請求予定日終了日 = null;
            入金予定日開始加減値 = null;
            入金予定日開始月 = null;
            入金予定日開始日 = null;
            入金予定日終了加減値 = null;
            入金予定日終了月 = null;
            入金予定日終了日 = null;
            指示書番号 = null;
            請求書番号 = null;
            納品書発行状態 = null;
            請求書発行 = null;
            削除済みを含める = null;
            専用伝票 = null; 
            通貨 = null;
        }
    }
}
