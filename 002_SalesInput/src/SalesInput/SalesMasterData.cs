using System;
using System.Collections.Generic;

namespace SalesInput
{
    /// <summary>
    /// 売上マスタ管理テーブルクラス
    /// </summary>
    public class SalesMasterData
    {
        /// <summary>
        /// 売上id
        /// </summary>
        public int 売上id;

        /// <summary>
        /// 業務id
        /// </summary>
        public int 業務id;

        /// <summary>
        /// 業務詳細id
        /// </summary>
        public int 業務詳細id;

        /// <summary>
        /// 入力社員id
        /// </summary>
        public int 入力社員id;

        /// <summary>
        /// 入力日
        /// </summary>
        public DateTime 入力日;

        /// <summary>
        /// その他
        /// </summary>
        public string その他;

        /// <summary>
        /// 作成者id
        /// </summary>
        public int 作成者id;

        /// <summary>
        /// 確認者id
        /// </summary>
        public int 確認者id;

        /// <summary>
        /// 伝票
        /// </summary>
        public bool 伝票;

        /// <summary>
        /// 入金
        /// </summary>
        public bool 入金;

        /// <summary>
        /// 伝票番号
        /// </summary>
        public int 伝票番号;

        /// <summary>
        /// 指示書no
        /// </summary>
        public string 指示書no;

        /// <summary>
        /// 売上明細集合
        /// </summary>
        public List<SalesDetailsMaster> salesDetailsMaster;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public SalesMasterData()
        {
            Clear();
        }

        /// <summary>
        /// インスタンスを初期化します
        /// </summary>
        public void Clear()
        {
            売上id = 0;
            業務id = 0;
            業務詳細id = 0;
            入力社員id = 0;
            入力日 = DateTime.Now;
            その他 = string.Empty;
            作成者id = 0;
            確認者id = 0;
            伝票 = false;
            入金 = false;
            伝票番号 = 0;
            指示書no = string.Empty;
            salesDetailsMaster = new List<SalesDetailsMaster>();
        }
    }
}
