-- PayMaster / CommonClassLib の PostgreSQL スキーマ(データなし)。DBAccess.vb の SQL、テーブルアクセサの FieldType、社員マスターが名指す表・列・シーケンス。

CREATE SEQUENCE 売上管理テーブル_伝票番号_seq;
CREATE SEQUENCE 請求先マスター_請求先no_seq;
CREATE SEQUENCE 請求書管理テーブル_請求書番号_seq;

CREATE TABLE 社員マスター (
    社員id integer PRIMARY KEY,
    氏名 varchar
);

CREATE TABLE 区分マスター (
    区分id integer,
    区分コード integer,
    名称 varchar,
    PRIMARY KEY (区分id, 区分コード)
);

CREATE TABLE 顧客マスター (
    顧客id integer PRIMARY KEY,
    得意先コード varchar,
    会社名 varchar,
    カイシャメイ varchar,
    "支社名／支店名" varchar,
    請求先住所 varchar,
    市区町村 varchar,
    都道府県 varchar,
    郵便番号 varchar,
    国名 varchar,
    住所1 varchar,
    住所2 varchar,
    電話番号 varchar,
    内線番号 varchar,
    fax番号 varchar,
    電子メールアドレス varchar,
    取引先コード integer,
    営業担当者 varchar,
    備考 varchar,
    取引区分 varchar,
    顧客区分 varchar,
    デフォルト見積内容 varchar,
    デフォルト品名 varchar,
    登録日 date
);

CREATE TABLE 顧客担当者マスター (
    担当者id integer,
    顧客id integer,
    部署名 varchar,
    役職 varchar,
    氏名 varchar,
    シメイ varchar,
    電話番号 varchar,
    内線番号 varchar,
    fax番号 varchar,
    電子メールアドレス varchar,
    備考 varchar,
    PRIMARY KEY (顧客id, 担当者id)
);

CREATE TABLE 顧客ランクマスター (
    ランクid integer PRIMARY KEY,
    顧客id integer,
    チャージid integer,
    "f/y" integer,
    ランク varchar,
    営業担当者id integer
);

CREATE TABLE 顧客年度別ランクマスター (
    顧客id integer,
    年度 integer,
    rank varchar
);

CREATE TABLE 訪問ランクマスター (
    訪問ランクid varchar PRIMARY KEY,
    訪問ランク名 varchar,
    最終更新日時 timestamp,
    最終更新者 integer
);

CREATE TABLE 集計日マスター (
    "F/Y" integer PRIMARY KEY,
    集計開始日 timestamp,
    集計終了日 timestamp
);

CREATE TABLE システム情報マスター (
    日付変更時刻 varchar
);

CREATE TABLE 請求先マスター (
    請求先no integer PRIMARY KEY,
    請求先名 varchar,
    セイキュウサキメイ varchar,
    郵便番号 varchar,
    住所1 varchar,
    住所2 varchar,
    電話番号 varchar,
    "FAX番号" varchar,
    電子メールアドレス varchar,
    営業担当者 integer,
    税率 integer,
    端数処理 integer,
    敬称 integer,
    締日1 varchar,
    締日2 varchar,
    課税方法 integer,
    回収種別 varchar,
    回収予定月数 integer,
    回収予定日数 integer,
    専用伝票 varchar,
    備考 varchar,
    所属部署 varchar,
    担当者 varchar,
    登録日 date
);

CREATE TABLE 顧客請求先組合せマスター (
    顧客id integer,
    請求先no integer,
    PRIMARY KEY (顧客id, 請求先no)
);

CREATE TABLE 売上管理テーブル (
    伝票番号 integer PRIMARY KEY,
    指示書番号 varchar,
    "顧客ID" integer,
    営業担当者 integer,
    伝票日付 date,
    請求日 date,
    入金予定日 date,
    税区分 varchar,
    伝票発行状態 integer,
    入金状態 integer,
    入力者 integer,
    更新日時 timestamp,
    請求先no integer,
    メモ varchar,
    見積番号 varchar,
    課税方法 integer,
    合計から値引 integer,
    通貨フラグ integer,
    為替レート numeric,
    登録状態 integer,
    送付状態 integer
);

CREATE TABLE 売上明細テーブル (
    伝票番号 integer,
    詳細番号 integer,
    品名 varchar,
    詳細内容 varchar,
    数量 integer,
    単位 integer,
    単価 numeric,
    指示書no varchar,
    売上詳細id integer,
    税込み単価 numeric,
    ドル単価 numeric,
    備考 varchar,
    PRIMARY KEY (伝票番号, 詳細番号)
);

CREATE TABLE 請求書管理テーブル (
    請求書番号 integer,
    伝票番号 integer,
    請求書発行日時 timestamp,
    有効フラグ varchar,
    PRIMARY KEY (請求書番号, 伝票番号)
);

CREATE TABLE 売上項目マスター (
    売上項目id integer PRIMARY KEY,
    工程no integer,
    工程名 varchar,
    工程詳細no integer,
    工程詳細名 varchar
);

CREATE TABLE 見積管理テーブル (
    見積番号 varchar PRIMARY KEY,
    顧客id integer,
    請求先no integer,
    営業担当者 integer,
    備考 varchar,
    小数点フラグ integer
);

CREATE TABLE 見積明細テーブル (
    見積番号 varchar,
    品名 varchar,
    数量 integer,
    単位 integer,
    単価 numeric,
    詳細 integer,
    詳細名称 varchar
);

CREATE TABLE 業務マスター (
    指示書no varchar,
    集計用指示書no varchar,
    集計日 date,
    見積書no varchar,
    見積書1no varchar,
    見積書2no varchar,
    見積書3no varchar,
    見積書4no varchar,
    担当者id integer,
    売上連絡用メモ varchar
);

CREATE TABLE 入金情報テーブル (
    請求先no integer,
    入金日 date,
    入金金額 integer,
    登録者 integer,
    備考 varchar,
    登録日時 timestamp
);

CREATE TABLE 消費税テーブル (
    消費税 numeric,
    税率 numeric,
    税 numeric,
    税開始日付 date,
    税終了日付 date
);

CREATE TABLE 売上マスター (
    売上id integer PRIMARY KEY,
    業務id integer,
    業務詳細id integer,
    入力社員id integer,
    入力日 date,
    その他 varchar,
    作成者id integer,
    確認者id integer,
    伝票 boolean,
    入金 boolean,
    伝票番号 integer
);

CREATE TABLE 売上詳細マスター (
    売上詳細id integer PRIMARY KEY,
    売上id integer,
    工程no integer,
    工程 varchar,
    工程詳細no integer,
    工程詳細 varchar,
    数量 integer,
    "@" numeric,
    "－調整金額" integer,
    "＋調整金額" integer,
    備考 varchar
);

CREATE TABLE 売上一覧検索パターンテーブル (
    パターンid integer,
    パターン名称 varchar,
    納品書no integer,
    見積番号 varchar,
    請求先 integer,
    納品書発行日開始加減値 integer,
    納品書発行日開始月 integer,
    納品書発行日開始日 integer,
    納品書発行日終了加減値 integer,
    納品書発行日終了月 integer,
    納品書発行日終了日 integer,
    請求予定日開始加減値 integer,
    請求予定日開始月 integer,
    請求予定日開始日 integer,
    請求予定日終了加減値 integer,
    請求予定日終了月 integer,
    請求予定日終了日 integer,
    入金予定日開始加減値 integer,
    入金予定日開始月 integer,
    入金予定日開始日 integer,
    入金予定日終了加減値 integer,
    入金予定日終了月 integer,
    入金予定日終了日 integer,
    指示書番号 varchar,
    請求書番号 integer,
    納品書発行状態 varchar,
    請求書発行 varchar,
    削除済みを含める varchar,
    専用伝票 varchar,
    通貨 varchar
);
