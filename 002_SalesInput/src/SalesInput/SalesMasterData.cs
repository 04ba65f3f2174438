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

    /// <summary>
    /// 売上詳細マスタクラス（DBAccess.Insert売上詳細マスターの1行）
    /// </summary>
    public class SalesDetailsMaster
    {
        /// <summary>
        /// 売上詳細id
        /// </summary>
        public int 売上詳細id;

        /// <summary>
        /// 売上id
        /// </summary>
        public int 売上id;

        /// <summary>
        /// 工程no
        /// </summary>
        public int 工程no;

        /// <summary>
        /// 工程
        /// </summary>
        public string 工程;

        /// <summary>
        /// 工程詳細no
        /// </summary>
        public int 工程詳細no;

        /// <summary>
        /// 工程詳細
        /// </summary>
        public string 工程詳細;

        /// <summary>
        /// 数量
        /// </summary>
        public int 数量;

        /// <summary>
        /// ＠（単価）
        /// </summary>
        public double アットマーク;

        /// <summary>
        /// －調整金額
        /// </summary>
        public int マイナス調整金額;

        /// <summary>
        /// ＋調整金額
        /// </summary>
        public int プラス調整金額;

        /// <summary>
        /// 備考
        /// </summary>
        public string 備考;
    }
}
