' Wraps one PostgreSQL connection for the sales, billing, payment and customer screens. Each
' public method builds its SQL as plain text, with argument values formatted into it, and runs it
' on the shared connection. It returns the filled DataTable's rows, a single number, a Boolean or
' a list of typed items. The constructor only prepares the connection: Connect must run before
' commands that use ExecuteNonQuery, and Disconnect closes it. Transaction, Commit and Rollback
' bracket a Serializable transaction on that same connection, and isTransaction reports whether
' one is open. New keys come either from PostgreSQL sequences through nextval, or from MAX plus
' one read just before the insert.
Imports System.Text
Imports Npgsql

Imports CommonClassLib.Initialize

Imports CommonClassLib.Types.Db.Tables.PostgreSQL

Namespace Db

    ''' <summary>
    ''' Holds one Npgsql connection and at most one open transaction, and every method below issues
    ''' its SQL on that same connection, so one instance is one database session. NpgsqlConnection
    ''' carries one command at a time, so calls on one instance must follow one another rather than
    ''' run from several threads at once. The fields are Protected, so a derived class can issue its
    ''' own commands in the same session.
    ''' </summary>
    Public Class DBAccess

#Region "メンバー"

        ''' <summary>
        ''' Created closed by the constructor and never replaced; Connect and Disconnect open and
        ''' close it, and every query method hands it to its NpgsqlCommand.
        ''' </summary>
        Protected _con As NpgsqlConnection = Nothing                                           'DB接続
        ''' <summary>
        ''' Set by Transaction, read by isTransaction, and used by Commit and Rollback, which set it
        ''' back to Nothing.
        ''' </summary>
        Protected _tran As NpgsqlTransaction = Nothing

#End Region


#Region "接続プロパティ"
        ''' <summary>コンストラクタ</summary>
        ''' <param name="aInitParam">初期化情報</param>
        Public Sub New(ByVal aInitParam As InitializingInfo)

            ' Settings are joined in Npgsql's key=value; form, each pair ending in a semicolon
            ' except the final Encoding pair. With host H, port P, user U, password W and database
            ' D the result reads Server=H;Port=P;User Id=U;Password=W;Database=D;Encoding=UTF8.
            Dim connectionString As New StringBuilder

            With connectionString
                .AppendFormat("Server={0};", aInitParam.Postgres.IpAddress)
                .AppendFormat("Port={0};", aInitParam.Postgres.Port)
                .AppendFormat("User Id={0};", aInitParam.Postgres.UserName)
                .AppendFormat("Password={0};", aInitParam.Postgres.Password)
                .AppendFormat("Database={0};", aInitParam.Postgres.DbName)
                .AppendFormat("Encoding=UTF8")
            End With

            ' Only builds the connection object. Nothing is sent to the server until Connect opens
            ' it, so a wrong host or password surfaces there, not here.
            _con = New NpgsqlConnection(connectionString.ToString)

        End Sub

        ''' <summary>DBに接続します。</summary>
        Public Sub Connect()
            ' Needed before Transaction and before the Insert, Update and Delete methods, whose
            ' ExecuteNonQuery requires an open connection. Methods that only call adapter.Fill
            ' would still run on a closed connection, because DbDataAdapter opens and closes it
            ' around the fill.
            _con.Open()
        End Sub

        ''' <summary>DBから切断します。</summary>
        Public Sub Disconnect()
            ' Closing ends the server session, and PostgreSQL discards any changes from a
            ' transaction that was still open and uncommitted.
            _con.Close()
        End Sub

        Public Sub Transaction()
            ' Under Serializable, PostgreSQL may abort one of two conflicting transactions with a
            ' serialization failure. That reaches the caller as an exception from a later command
            ' or from Commit, after which Rollback clears _tran so isTransaction reports False
            ' again.
            _tran = _con.BeginTransaction(IsolationLevel.Serializable)
        End Sub

        ''' <summary>
        ''' トランザクション中ならTrue
        ''' </summary>
        ''' <returns></returns>
        Public Function isTransaction() As Boolean
            ' Reports whether a transaction begun by Transaction is still open; Commit and
            ' Rollback end it.
            Dim result As Boolean = False

            If Not _tran Is Nothing Then
                result = True
            Else
                result = False
            End If

            Return result
        End Function

        Public Sub Commit()
            ' Throws NullReferenceException if no transaction is open: Transaction has not been
            ' called, or the transaction has already been committed or rolled back.
            _tran.Commit()
            _tran = Nothing
        End Sub

        Public Sub Rollback()
            ' Has the same precondition as Commit: a transaction must be open.
            _tran.Rollback()
            _tran = Nothing
        End Sub

        ''' <summary>
        ''' SQLの文字列リテラルに埋め込む値の単一引用符をエスケープします。
        ''' </summary>
        Private Function EscapeSql(ByVal value As String) As String
            ' Nothing passes through unchanged, and String.Format then renders it as empty text.
            ' So a Nothing argument becomes the empty literal '' in the SQL, not NULL.
            If value Is Nothing Then
                Return value
            End If
            ' Doubling each single quote keeps the value inside its surrounding quotes: Shop's
            ' becomes Shop''s, which PostgreSQL reads back as Shop's. Percent signs and
            ' underscores are left alone, so inside a LIKE pattern they keep their wildcard
            ' meaning.
            Return value.Replace("'", "''")
        End Function
#End Region


#Region "select"

        ''' <summary>
        ''' 顧客マスターのMAX得意先コードを取得します。
        ''' </summary>
        Public Function select顧客マスターMAX得意先コード() As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            ' A 得意先コード made only of digits (regex ^[0-9]+$) is cast to integer, and any other code
            ' counts as 0. For codes '0012', 'A01' and '105' the column becomes 12, 0 and 105. A
            ' digit string beyond the integer range makes the cast fail and the whole query throw.
            sql = sql & "Select" & System.Environment.NewLine
            sql = sql & " (case" & System.Environment.NewLine
            sql = sql & " when (得意先コード ~ '^[0-9]+$') is true then cast(得意先コード as integer)" & System.Environment.NewLine
            sql = sql & " else 0" & System.Environment.NewLine
            sql = sql & " end" & System.Environment.NewLine
            sql = sql & " ) as 得意先コード" & System.Environment.NewLine
            sql = sql & " from 顧客マスター" & System.Environment.NewLine
            ' ORDER BY resolves 得意先コード to the computed output column, so sorting is numeric and
            ' descending. The example gives 105, 12, 0, and the first row holds the highest
            ' numeric code. All rows are returned; an empty table yields an empty collection.
            sql = sql & " order by 得意先コード desc"

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            ' Fill runs the query and loads every result row into dt, taking its column names and
            ' types from the result set.
            adapter.Fill(dt)

            ' The collection stays attached to dt, so callers can reach column metadata through a
            ' row's Table. No rows gives Count 0, never Nothing.
            Return dt.Rows

        End Function


        ''' <summary>
        ''' 顧客マスターから必要情報を取得します。
        ''' </summary>
        Public Function Select顧客マスター() As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            ' No ORDER BY, so PostgreSQL returns the rows in no guaranteed order, and only these
            ' three columns are loaded.
            sql = sql & "Select 得意先コード, 会社名, 顧客id"
            sql = sql & " From 顧客マスター"

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 社員マスターを全件取得します。
        ''' </summary>
        Public Function Select社員マスター() As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select 社員id, 氏名"
            sql = sql & " From 社員マスター"
            ' Sorted by 社員id ascending, so lists built from these rows follow employee id order.
            sql = sql & " ORDER by 社員id"

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 区分マスターの内容を取得します。
        ''' </summary>
        Public Function Select区分マスターFor区分idAnd区分コード(ByVal 区分id As Integer, ByVal 区分コード As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select 区分コード, 名称"
            sql = sql & " From 区分マスター"
            ' & turns the Integer arguments into decimal text, so 区分id 5 and 区分コード 3 give where
            ' "区分id" = 5 and "区分コード" = 3. Only rows with that exact pair come back.
            sql = sql & " where ""区分id"" = " & 区分id
            sql = sql & " and ""区分コード"" = " & 区分コード

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        '2012/2/13追記
        ''' <summary>
        ''' 区分マスターの内容を取得します。
        ''' </summary>
        Public Function Select区分マスターFor区分id(ByVal 区分id As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select 区分コード, 名称"
            sql = sql & " From 区分マスター"
            sql = sql & " where ""区分id"" = "
            ' String.Format renders the id as plain digits, so 区分id 7 yields where "区分id" = 7, and
            ' every 区分コード under that id is returned.
            sql = sql & String.Format("{0}", 区分id)

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            ' Making 区分コード the primary key lets callers look a row up with dt.Rows.Find(code)
            ' instead of scanning. Setting the key throws if two returned rows share a 区分コード.
            dt.PrimaryKey = New DataColumn() {dt.Columns.Item("区分コード")}

            Return dt.Rows

        End Function

#End Region

#Region "select"
        ''' <summary>
        ''' 売上管理テーブルの伝票番号に登録するNEXTVALを取得します。
        ''' </summary>
        Public Function Select売上管理テーブルFor伝票番NextVal() As Integer

            Dim rows As DataRowCollection
            Dim row As DataRow
            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim _tbl_dt As DataTable

            sql = String.Empty
            ' nextval advances the sequence on every call. The value is not given back if the
            ' insert that uses it later fails or is rolled back, so numbers can be skipped but are
            ' not handed out twice.
            sql = sql & "Select nextVal('売上管理テーブル_伝票番号_seq')"

            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            _tbl_dt = New DataTable
            adapter.Fill(_tbl_dt)

            rows = _tbl_dt.Rows

            ' SELECT nextval returns exactly one row, so Item(0) is present here.
            row = rows.Item(0)

            ' The sequence's bigint value is parsed through its text, so a value above
            ' Integer.MaxValue makes Integer.Parse throw OverflowException.
            Return Integer.Parse(row.ItemArray(0).ToString)

        End Function

        ''' <summary>
        ''' 売上管理テーブルに登録を行います。
        ''' </summary>
        Public Function Insert売上管理テーブル(ByVal 伝票番号 As Integer, _
                                        ByVal 指示書番号 As String, _
                                        ByVal 顧客ID As Integer, _
                                        ByVal 営業担当者 As Integer, _
                                        ByVal 伝票日付 As Date, _
                                        ByVal 請求日 As Date, _
                                        ByVal 入金予定日 As Date, _
                                        ByVal 税区分 As String, _
                                        ByVal 伝票発行状態 As Integer, _
                                        ByVal 入金状態 As Integer, _
                                        ByVal 入力者 As Integer?, _
                                        ByVal 請求先no As Integer, _
                                        ByVal メモ As String, _
                                        ByVal 見積番号 As String, _
                                        ByVal 課税方法 As Integer, _
                                        ByVal 合計から値引 As Integer, _
                                        ByVal 通貨フラグ As Integer, _
                                        ByVal 為替レート As Double?, _
                                        ByVal 登録状態 As Integer, _
                                        ByVal 送付状態 As Integer) As Integer

            Dim result As Boolean = False
            Dim sequence As Integer = 0

            Try

                '更新処理
                Dim sql As String = String.Empty
                sql = sql & "Insert INTO 売上管理テーブル"
                sql = sql & "( 伝票番号, 指示書番号, ""顧客ID"", 営業担当者, 伝票日付, 請求日,"
                sql = sql & "入金予定日, 税区分, 伝票発行状態, 入金状態, 入力者, 更新日時, ""請求先no"","
                sql = sql & "メモ, 見積番号, 課税方法, 通貨フラグ, 登録状態, 為替レート, 送付状態, 合計から値引 )"
                ' Values are appended in the same order as the column list above, from 伝票番号
                ' through 合計から値引, 21 in each. A new column must be added at the same position in
                ' both lists.
                sql = sql & String.Format(" VALUES({0} ,", 伝票番号)
                sql = sql & String.Format("'{0}', ", EscapeSql(指示書番号))
                sql = sql & String.Format("{0}, ", 顧客ID)
                sql = sql & String.Format("{0}, ", 営業担当者)
                ' Dates are written as yyyy-MM-dd literals, so any time of day held in the Date
                ' argument is dropped; 15:30 on a day D is stored as D alone.
                sql = sql & String.Format("'{0}', ", 伝票日付.ToString("yyyy-MM-dd"))
                sql = sql & String.Format("'{0}', ", 請求日.ToString("yyyy-MM-dd"))
                sql = sql & String.Format("'{0}', ", 入金予定日.ToString("yyyy-MM-dd"))
                ' An empty or Nothing 税区分 is stored as SQL NULL. The text arguments メモ, 見積番号 and
                ' 指示書番号 are always quoted, so Nothing or empty stores '' for them.
                If String.IsNullOrEmpty(税区分) Then
                    sql = sql & String.Format("{0}, ", "NULL")
                Else
                    sql = sql & String.Format("'{0}', ", EscapeSql(税区分))
                End If
                sql = sql & String.Format("{0}, ", 伝票発行状態)
                sql = sql & String.Format("{0}, ", 入金状態)
                ' A missing 入力者 becomes NULL; with a value, String.Format prints the underlying
                ' integer, e.g. 42.
                If 入力者.HasValue Then
                    sql = sql & String.Format("{0}, ", 入力者)
                Else
                    sql = sql & String.Format("{0}, ", "Null")
                End If
                ' 更新日時 comes from the client machine's clock at the moment the SQL is built, to
                ' the second, not from the database server.
                sql = sql & String.Format("'{0}', ", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                sql = sql & String.Format("{0}, ", 請求先no)
                sql = sql & String.Format("'{0}', ", EscapeSql(メモ))
                sql = sql & String.Format("'{0}', ", EscapeSql(見積番号))
                ' 課税方法 here and 合計から値引 at the end are Integers written inside quotes. PostgreSQL
                ' converts the quoted literal to the column's type, so '2' is taken as if 2 were
                ' written bare.
                sql = sql & String.Format("'{0}', ", 課税方法)
                sql = sql & String.Format("{0}, ", 通貨フラグ)
                sql = sql & String.Format("{0}, ", 登録状態)
                ' The rate is formatted with the current culture, so the statement relies on that
                ' culture printing a period as the decimal separator for 1.25 to arrive as 1.25. A
                ' missing rate is stored as NULL.
                If 為替レート.HasValue Then
                    sql = sql & String.Format("{0}, ", 為替レート)
                Else
                    sql = sql & String.Format("{0}, ", "Null")
                End If
                sql = sql & String.Format("{0}, ", 送付状態)
                sql = sql & String.Format("'{0}') ", 合計から値引)

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                ' ExecuteNonQuery returns the number of inserted rows. Anything but 1 becomes an
                ' ApplicationException, and the Catch block passes every exception on to the
                ' caller.
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("売上管理テーブル Insert 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return sequence

        End Function

        ''' <summary>
        ''' 伝票番号を元に売上管理テーブルを検索します。
        ''' </summary>
        Public Function Select売上管理テーブルFor伝票番号(ByVal 伝票番号 As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            ' Select * loads every column of the matching slip header; an unknown number gives an
            ' empty collection.
            sql = sql & "Select *"
            sql = sql & " From 売上管理テーブル"
            sql = sql & " where ""伝票番号"" = "
            sql = sql & String.Format("{0}", 伝票番号)

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function
#End Region

#Region "Update"
        ''' <summary>
        ''' 売上管理テーブルに更新を行います。
        ''' </summary>
        Public Function Update売上管理テーブル(ByVal 伝票番号 As Integer, _
                                        ByVal 指示書番号 As String, _
                                        ByVal 顧客ID As Integer, _
                                        ByVal 営業担当者 As Integer, _
                                        ByVal 伝票日付 As Date, _
                                        ByVal 請求日 As Date, _
                                        ByVal 入金予定日 As Date, _
                                        ByVal 税区分 As String, _
                                        ByVal 伝票発行状態 As Integer, _
                                        ByVal 入金状態 As Integer, _
                                        ByVal 入力者 As Integer?, _
                                        ByVal 請求先no As Integer, _
                                        ByVal メモ As String, _
                                        ByVal 見積番号 As String, _
                                        ByVal 課税方法 As Integer, _
                                        ByVal 合計から値引 As Integer, _
                                        ByVal 通貨フラグ As Integer, _
                                        ByVal 為替レート As Double?, _
                                        ByVal 登録状態 As Integer, _
                                        ByVal 送付状態 As Integer) As Boolean

            Dim result = False

            Try

                '更新処理
                Dim sql As String = String.Empty
                sql = sql & "Update 売上管理テーブル"
                sql = sql & " set"
                ' Every listed column is overwritten on each call, so callers pass the full
                ' current state of the slip, not only the changed fields. 伝票番号 itself is never
                ' changed.
                sql = sql & String.Format("""指示書番号""='{0}', ", EscapeSql(指示書番号))
                sql = sql & String.Format("""顧客ID""={0}, ", 顧客ID)
                sql = sql & String.Format("""営業担当者""={0}, ", 営業担当者)
                sql = sql & String.Format("""伝票日付""='{0}', ", 伝票日付.ToString("yyyy-MM-dd"))
                sql = sql & String.Format("""請求日""='{0}', ", 請求日.ToString("yyyy-MM-dd"))
                sql = sql & String.Format("""入金予定日""='{0}', ", 入金予定日.ToString("yyyy-MM-dd"))
                ' Empty or Nothing 税区分 writes NULL, as the insert does. The other text fields are
                ' always quoted, so Nothing stores ''.
                If String.IsNullOrEmpty(税区分) Then
                    sql = sql & String.Format("""税区分""={0}, ", "Null")
                Else
                    sql = sql & String.Format("""税区分""='{0}', ", EscapeSql(税区分))
                End If
                sql = sql & String.Format("""伝票発行状態""={0}, ", 伝票発行状態)
                sql = sql & String.Format("""入金状態""={0}, ", 入金状態)
                If 入力者.HasValue Then
                    sql = sql & String.Format("""入力者""={0}, ", 入力者)
                Else
                    sql = sql & String.Format("""入力者""={0}, ", "Null")
                End If
                ' 更新日時 is refreshed from the client clock on every update, even when no other
                ' value differs.
                sql = sql & String.Format("""更新日時""='{0}', ", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                sql = sql & String.Format("""請求先no""={0}, ", 請求先no)
                sql = sql & String.Format("""メモ""='{0}', ", EscapeSql(メモ))
                sql = sql & String.Format("""課税方法""={0}, ", 課税方法)
                sql = sql & String.Format("""合計から値引""={0}, ", 合計から値引)
                sql = sql & String.Format("""通貨フラグ""={0}, ", 通貨フラグ)
                sql = sql & String.Format("""登録状態""={0}, ", 登録状態)
                If 為替レート.HasValue Then
                    ' A Double rate is printed with the current culture's decimal separator; a
                    ' missing rate clears the column to NULL.
                    sql = sql & String.Format("""為替レート""={0}, ", 為替レート)
                Else
                    sql = sql & String.Format("""為替レート""={0}, ", "Null")
                End If
                sql = sql & String.Format("""送付状態""={0}, ", 送付状態)
                ' 見積番号 is the last assignment, so its format has no trailing comma before the
                ' WHERE clause. A column added after it needs a comma added here.
                sql = sql & String.Format("""見積番号""='{0}' ", EscapeSql(見積番号))
                ' The integer 伝票番号 is quoted, and PostgreSQL converts '15' to the column's type
                ' for the comparison.
                sql = sql & String.Format(" where ""伝票番号""='{0}'", 伝票番号)

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                ' A 伝票番号 that matches no row returns 0. That is reported as an
                ' ApplicationException, not as a False result, so a normal return is always True.
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("売上管理テーブル Update 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "Delete"
        ''' <summary>
        ''' 売上管理テーブルから伝票番号を元に削除します。
        ''' </summary>
        Public Function Delete売上管理テーブル(ByVal 伝票番号 As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 売上管理テーブル"
                ' Removes only the slip header row. 売上明細テーブル lines with the same 伝票番号 are handled
                ' by Delete売上明細テーブル or Delete売上明細テーブルFrom伝票番号. Zero deleted rows raises an
                ' ApplicationException.
                sql = sql & String.Format(" where ""伝票番号""='{0}'", 伝票番号)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("売上管理テーブル Delete 失敗")
                End If

            Catch ex As Exception

                Throw ex

            End Try

            Return result

        End Function
#End Region

#Region "select"
        ''' <summary>
        ''' 売上明細テーブルのMAX詳細番号を取得します。
        ''' </summary>
        ''' <returns>MAX詳細番号</returns>
        ''' <remarks>
        ''' ・伝票が存在せず、MAX詳細番号が取得できない場合、0を返却します。
        ''' </remarks>
        Public Function Selectt売上明細テーブルMAX詳細番号(ByVal 伝票番号 As Integer) As Integer

            Dim sql As String
            Dim _tbl_cmd As NpgsqlCommand
            Dim _tbl_adapter As NpgsqlDataAdapter
            Dim _tbl_dt As DataTable
            Dim row As DataRow
            Dim rows As DataRowCollection

            sql = String.Empty
            sql = sql & "Select MAX(詳細番号)"
            sql = sql & " From 売上明細テーブル"
            sql = sql & " where ""伝票番号"" = "
            sql = sql & String.Format("{0}", 伝票番号)

            _tbl_cmd = New NpgsqlCommand(sql, _con)
            _tbl_adapter = New NpgsqlDataAdapter(_tbl_cmd)

            _tbl_dt = New DataTable
            _tbl_adapter.Fill(_tbl_dt)

            rows = _tbl_dt.Rows

            ' An aggregate without GROUP BY always returns exactly one row, so Item(0) exists even
            ' for an unknown slip.
            row = rows.Item(0)

            If IsDBNull(row.ItemArray(0)) Then
                Return 0
            Else
                Return Integer.Parse(row.ItemArray(0).ToString)
            End If

        End Function

        ''' <summary>
        ''' 売上明細テーブルを伝票番号から検索します。
        ''' </summary>
        ''' <param name="伝票番号">伝票番号</param>
        ''' <returns>売上明細テーブル</returns>
        ''' <remarks></remarks>
        Public Function Select売上明細テーブルFor伝票番号(ByVal 伝票番号 As Integer) As DataRowCollection


            Dim sql As String = String.Empty
            sql = sql & "Select *" & System.Environment.NewLine
            sql = sql & " From 売上明細テーブル" & System.Environment.NewLine
            sql = sql & " where ""伝票番号"" = "
            sql = sql & String.Format("{0}", 伝票番号) & System.Environment.NewLine
            ' Lines come back in 詳細番号 order, which is the order callers receive them in.
            sql = sql & " order by ""詳細番号""" & System.Environment.NewLine

            Dim _tbl_cmd As New NpgsqlCommand(sql, _con)
            Dim _tbl_adapter As New NpgsqlDataAdapter(_tbl_cmd)

            Dim _tbl_dt As New DataTable
            _tbl_adapter.Fill(_tbl_dt)

            Return _tbl_dt.Rows

        End Function
#End Region

#Region "Update"
        ''' <summary>
        ''' 売上明細テーブルの更新を行います。
        ''' </summary>
        ''' <param name="伝票番号">伝票番号</param>
        ''' <param name="詳細番号">詳細番号</param>
        ''' <param name="品名">品名</param>
        ''' <param name="詳細内容">内容</param>
        ''' <param name="数量">数量</param>
        ''' <param name="単位">単位</param>
        ''' <param name="単価">単価</param>
        ''' <param name="備考">備考</param>
        ''' <returns>成否</returns>
        ''' <remarks></remarks>
        Public Function Update売上明細テーブル(ByVal 伝票番号 As Integer, _
                                ByVal 詳細番号 As Integer, _
                                ByVal 品名 As String, _
                                ByVal 詳細内容 As String, _
                                ByVal 数量 As Integer, _
                                ByVal 単位 As Integer, _
                                ByVal 単価 As Double, _
                                ByVal 備考 As String, _
                                ByVal 指示書no As String, _
                                ByVal 売上詳細id As Integer?, _
                                ByVal 税込み単価 As Double, _
                                ByVal ドル単価 As Double?) As Boolean

            Dim result = False

            Try

                '更新処理
                Dim sql As String = String.Empty
                sql = sql & "Update 売上明細テーブル"
                sql = sql & " set"
                ' The row is chosen by 伝票番号 and 詳細番号 together, and every listed column is
                ' overwritten. Text arguments passed as Nothing are stored as ''.
                sql = sql & String.Format("""品名""='{0}', ", EscapeSql(品名))
                sql = sql & String.Format("""詳細内容""='{0}', ", EscapeSql(詳細内容))
                sql = sql & String.Format("""数量""={0}, ", 数量)
                sql = sql & String.Format("""単位""={0}, ", 単位)
                ' 単価 and 税込み単価 are Doubles printed with the current culture, so they rely on a
                ' period as the decimal separator.
                sql = sql & String.Format("""単価""={0}, ", 単価)
                sql = sql & String.Format("""指示書no""='{0}', ", EscapeSql(指示書no))
                sql = sql & String.Format("""備考""='{0}', ", EscapeSql(備考))
                sql = sql & String.Format("""税込み単価""={0}, ", 税込み単価)
                ' A missing ドル単価 writes NULL. Whether ドル単価 is NULL decides whether Select請求金額合計 or
                ' Select請求金額合計Forドル通貨2nd counts the line.
                If ドル単価.HasValue Then
                    sql = sql & String.Format("""ドル単価""={0}, ", ドル単価)
                Else
                    sql = sql & String.Format("""ドル単価""={0}, ", "Null")
                End If
                ' 売上詳細id is the final assignment, so both branches omit the trailing comma before
                ' the WHERE clause.
                If 売上詳細id.HasValue Then
                    sql = sql & String.Format("""売上詳細id""={0}", 売上詳細id)
                Else
                    sql = sql & String.Format("""売上詳細id""={0}", "Null")
                End If
                sql = sql & String.Format(" where ""伝票番号""='{0}'", 伝票番号)
                sql = sql & String.Format(" and ""詳細番号""='{0}'", 詳細番号)

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                ' Exactly one row must change. An unknown 伝票番号/詳細番号 pair gives 0 and an
                ' ApplicationException.
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("売上明細テーブル Update 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "Delete"
        ''' <summary>
        ''' 売上明細テーブルから削除します。
        ''' </summary>
        ''' <param name="伝票番号">伝票番号</param>
        ''' <param name="詳細番号">詳細番号</param>
        ''' <returns>削除成否</returns>
        ''' <remarks></remarks>
        Public Function Delete売上明細テーブル(ByVal 伝票番号 As Integer, ByVal 詳細番号 As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 売上明細テーブル"
                ' Both keys are required, so only one line of the slip goes. Zero removed rows
                ' raises ApplicationException.
                sql = sql & String.Format(" where ""伝票番号""='{0}'", 伝票番号)
                sql = sql & String.Format(" and ""詳細番号""='{0}'", 詳細番号)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("売上明細テーブル Delete 失敗")
                End If

            Catch ex As Exception

                Throw ex

            End Try

            Return result

        End Function
#End Region

#Region "Insert"
        ''' <summary>
        ''' 売上明細テーブルにインサートするメソッドです。
        ''' </summary>
        ''' <param name="伝票番号">伝票番号</param>
        ''' <param name="詳細番号">詳細番号</param>
        ''' <param name="品名">品名</param>
        ''' <param name="詳細内容">詳細内容</param>
        ''' <param name="数量">数量</param>
        ''' <param name="単位">単位</param>
        ''' <param name="単価">単価</param>
        ''' <param name="備考">備考</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Insert売上明細テーブル(ByVal 伝票番号 As Integer, _
                    ByVal 詳細番号 As Integer, _
                    ByVal 品名 As String, _
                    ByVal 詳細内容 As String, _
                    ByVal 数量 As Integer, _
                    ByVal 単位 As Integer, _
                    ByVal 単価 As Double, _
                    ByVal 備考 As String, _
                    ByVal 指示書no As String, _
                    ByVal 売上詳細id As Integer?, _
                    ByVal 税込み単価 As Double, _
                    ByVal ドル単価 As Double?) As Boolean

            Dim result As Boolean = False

            Try

                Dim sql As String = String.Empty
                sql = sql & "Insert INTO 売上明細テーブル"
                ' The column order matches the VALUES order below, but not the parameter order:
                ' 備考 comes last here. Keep the columns and VALUES aligned.
                sql = sql & "( 伝票番号, 詳細番号, 品名, 詳細内容, 数量, 単位, 単価, 指示書no, 売上詳細id, 税込み単価, ドル単価, 備考 )"
                sql = sql & " VALUES("
                ' Values follow the column list above, so 備考 goes last even though it is an
                ' earlier parameter. Nullable arguments become NULL when empty, while 品名, 詳細内容 and
                ' 指示書no are always quoted text.
                sql = sql & String.Format("{0}, ", 伝票番号)
                sql = sql & String.Format("{0}, ", 詳細番号)
                sql = sql & String.Format("'{0}', ", EscapeSql(品名))
                sql = sql & String.Format("'{0}', ", EscapeSql(詳細内容))
                sql = sql & String.Format("{0}, ", 数量)
                sql = sql & String.Format("{0}, ", 単位)
                ' Doubles such as 単価 are printed with the current culture's decimal separator.
                sql = sql & String.Format("{0}, ", 単価)
                sql = sql & String.Format("'{0}', ", EscapeSql(指示書no))
                If 売上詳細id.HasValue Then
                    sql = sql & String.Format("{0}, ", 売上詳細id)
                Else
                    sql = sql & String.Format("{0}, ", "Null")
                End If
                sql = sql & String.Format("{0}, ", 税込み単価)
                If ドル単価.HasValue Then
                    sql = sql & String.Format("{0}, ", ドル単価)
                Else
                    sql = sql & String.Format("{0}, ", "Null")
                End If
                ' 備考 closes the VALUES list, matching its last place in the column list.
                sql = sql & String.Format("'{0}')", EscapeSql(備考))


                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("売上明細テーブル Insert 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "delete"
        ''' <summary>
        ''' 顧客マスターを顧客idを元に削除します。
        ''' </summary>
        Public Function Delete顧客マスターFor顧客id(ByVal 顧客id As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 顧客マスター"
                ' Removes the customer row by 顧客id alone; contact, rank and billing-link rows that
                ' refer to it are left as they are. Anything but exactly one deleted row raises
                ' ApplicationException.
                sql = sql & String.Format(" where ""顧客id""={0}", 顧客id)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("顧客マスター Delete 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function


#End Region

#Region "select"
        ''' <summary>
        ''' 請求書一覧画面用の検索を行います。
        ''' </summary>
        ''' <param name="得意先コード">得意先コード</param>
        ''' <param name="読み仮名">読み仮名</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Select顧客マスターForSearch(ByVal 得意先コード As String, _
                                         ByVal 営業担当者 As String, _
                                         ByVal ランク As String, _
                                         ByVal 得意先名 As String, _
                                         ByVal 読み仮名 As String, _
                                         ByVal 取引区分 As String, _
                                         ByVal 年度 As Integer, _
                                         ByVal 顧客区分 As Integer,
                                         ByVal 請求先名 As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            ' The SELECT list changes with ランク. When ランク is given, 顧客年度別ランクマスター.年度 is added as the
            ' first column and that table is joined, so callers must read columns by name, not by
            ' position.
            sql = sql & "Select" & System.Environment.NewLine
            If Not String.IsNullOrEmpty(ランク) Then
                sql = sql & " 顧客年度別ランクマスター.年度," & System.Environment.NewLine
            End If
            sql = sql & " 顧客マスター.顧客id," & System.Environment.NewLine
            sql = sql & " 顧客マスター.得意先コード," & System.Environment.NewLine
            sql = sql & " 顧客マスター.会社名," & System.Environment.NewLine
            sql = sql & " 顧客担当者マスター.電話番号," & System.Environment.NewLine
            sql = sql & " 顧客担当者マスター.fax番号," & System.Environment.NewLine
            sql = sql & " 顧客マスター.住所1," & System.Environment.NewLine
            sql = sql & " 顧客マスター.住所2," & System.Environment.NewLine
            sql = sql & " 顧客マスター.登録日 as 顧客登録日," & System.Environment.NewLine
            sql = sql & " 顧客マスター.取引区分," & System.Environment.NewLine
            sql = sql & " 社員マスター.氏名," & System.Environment.NewLine
            sql = sql & " 請求先マスター.請求先名," & System.Environment.NewLine
            sql = sql & " 請求先マスター.登録日 as 請求先登録日," & System.Environment.NewLine
            sql = sql & " 区分マスター.名称 as 顧客区分名" & System.Environment.NewLine
            sql = sql & " From 顧客マスター" & System.Environment.NewLine
            If Not String.IsNullOrEmpty(ランク) Then
                sql = sql & " left join 顧客年度別ランクマスター on 顧客マスター.顧客id = 顧客年度別ランクマスター.顧客id" & System.Environment.NewLine
            End If
            ' 営業担当者 is cast to integer to join 社員マスター. Any value that is not an integer, including
            ' '', makes the cast and so the whole query fail.
            sql = sql & " left join 社員マスター on cast(顧客マスター.営業担当者 as integer) = 社員マスター.社員id" & System.Environment.NewLine
            ' Each contact in 顧客担当者マスター and each linked 請求先 produces its own row, so one customer
            ' can appear several times; the ORDER BY keeps those rows together.
            sql = sql & " left join 顧客担当者マスター on 顧客マスター.顧客id = 顧客担当者マスター.顧客id" & System.Environment.NewLine
            sql = sql & " left join 顧客請求先組合せマスター on 顧客請求先組合せマスター.顧客id = 顧客マスター.顧客id" & System.Environment.NewLine
            sql = sql & " left join 請求先マスター on 請求先マスター.請求先no = 顧客請求先組合せマスター.請求先no" & System.Environment.NewLine
            ' This join brings in every 区分マスター row with 区分id 18, and the WHERE test below keeps
            ' the one whose 区分コード equals the customer's 顧客区分. Because that test sits in WHERE, a
            ' customer whose 顧客区分 is NULL or matches no code is dropped, unlike with the other
            ' left joins.
            sql = sql & " left join 区分マスター on 区分マスター.区分id = 18" & System.Environment.NewLine
            ' where 1=1 lets each optional condition below start with and, whichever of them are
            ' present.
            sql = sql & String.Format(" where 1=1") & System.Environment.NewLine
            sql = sql & " and 区分マスター.区分コード = cast(顧客マスター.顧客区分 as integer)" & System.Environment.NewLine
            ' Each empty filter argument is skipped. 得意先コード and 営業担当者 must match exactly, while
            ' 得意先名, 読み仮名 and 請求先名 are partial matches.
            If Not String.IsNullOrEmpty(得意先コード) Then
                sql = sql & String.Format(" and 顧客マスター.得意先コード  = '{0}'", EscapeSql(得意先コード)) & System.Environment.NewLine
            End If
            If Not String.IsNullOrEmpty(営業担当者) Then
                sql = sql & String.Format(" and 顧客マスター.営業担当者  = '{0}'", EscapeSql(営業担当者)) & System.Environment.NewLine
            End If
            If Not String.IsNullOrEmpty(ランク) Then
                ' With ランク 外, the rank table is joined but neither year nor rank is filtered, so a
                ' customer appears once per rank row it has, or once with a NULL 年度. Any other ランク
                ' restricts rows to that rank in 年度.
                If ランク.Equals("外") Then
                    '何もしない
                Else
                    sql = sql & String.Format(" and 顧客年度別ランクマスター.年度 = {0}", 年度) & System.Environment.NewLine
                    sql = sql & String.Format(" and 顧客年度別ランクマスター.rank = '{0}'", EscapeSql(ランク)) & System.Environment.NewLine
                End If
            End If
            If Not String.IsNullOrEmpty(得意先名) Then
                ' '%{0}%' matches the text anywhere in the name; a % or _ in the input keeps its
                ' wildcard meaning.
                sql = sql & String.Format(" and 顧客マスター.会社名 like ('%{0}%')", EscapeSql(得意先名)) & System.Environment.NewLine
            End If
            If Not String.IsNullOrEmpty(読み仮名) Then
                sql = sql & String.Format(" and 顧客マスター.カイシャメイ like ('%{0}%')", EscapeSql(読み仮名)) & System.Environment.NewLine
            End If
            If Not String.IsNullOrEmpty(請求先名) Then
                sql = sql & String.Format(" and 請求先マスター.請求先名 like ('%{0}%')", EscapeSql(請求先名)) & System.Environment.NewLine
            End If
            If Not String.IsNullOrEmpty(取引区分) Then
                ' 取引区分 0 also matches rows where the column is NULL, and the parentheses keep that
                ' or inside this one condition. 1 matches exactly, and any other non-empty value
                ' adds no filter.
                If 取引区分.Equals("0") Then
                    sql = sql & String.Format(" and (顧客マスター.取引区分 = '{0}'", 取引区分) & System.Environment.NewLine
                    sql = sql & String.Format(" or 顧客マスター.取引区分 is null)") & System.Environment.NewLine
                ElseIf 取引区分.Equals("1") Then
                    sql = sql & String.Format(" and 顧客マスター.取引区分 = '{0}'", 取引区分) & System.Environment.NewLine
                End If
            End If
            ' -1 disables the 顧客区分 filter. Any other number is compared as a quoted literal, e.g.
            ' 顧客区分 = '2'.
            If 顧客区分 <> -1 Then
                sql = sql & String.Format(" and 顧客マスター.顧客区分 = '{0}'", 顧客区分) & System.Environment.NewLine
            Else
                '何もしない
            End If
            ' Rows are ordered by customer and then contact, so the several rows one customer gets
            ' from the joins sit next to each other.
            sql = sql & " order by" & System.Environment.NewLine
            sql = sql & " 顧客マスター.顧客id" & System.Environment.NewLine
            sql = sql & " ,顧客担当者マスター.担当者id" & System.Environment.NewLine
            ' With ランク set, the rows for one customer and contact run from the latest 年度 down.
            If Not String.IsNullOrEmpty(ランク) Then
                sql = sql & " ,顧客年度別ランクマスター.年度 DESC" & System.Environment.NewLine
            End If

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' SQL文に"where"が含まれている場合"and"を設定そうでない場合"where"を設定します。
        ''' </summary>
        ''' <param name="sql">SQL文</param>
        ''' <returns>SQL文</returns>
        ''' <remarks></remarks>
        Private Function checkSQLData(ByVal sql As String) As String

            ' IndexOf is case-sensitive here, so only a lowercase where counts. "Select * From T"
            ' gets " where " appended, and "Select * From T where a=1" gets " and ". A where
            ' inside a name or literal also counts.
            If sql.IndexOf("where") = -1 Then
                sql = sql & " where "
            Else
                sql = sql & " and "
            End If

            Return sql
        End Function


        ''' <summary>
        ''' 顧客マスターを検索して条件に適合する場合、Trueを返却します。
        ''' </summary>
        ''' <param name="得意先コード">得意先コード</param>
        ''' <returns>存在するならTrue</returns>
        Public Function check顧客マスターFor得意先コード(ByVal 得意先コード As String) As Boolean

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select 得意先コード"
            sql = sql & " From 顧客マスター"
            ' Exact match on 得意先コード; only the number of returned rows is used.
            sql = sql & String.Format(" where ""得意先コード"" = '{0}'", EscapeSql(得意先コード))

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Dim result As Boolean = False

            ' True when at least one row has this code, so a code stored several times also counts
            ' as existing.
            If dt.Rows.Count > 0 Then
                result = True
            Else
                result = False
            End If

            Return result

        End Function

#End Region

#Region "insert"
        ''' <summary>
        ''' 顧客マスターにインサートするメソッドです
        ''' </summary>
        ''' <param name="得意先コード">得意先コード</param>
        ''' <param name="会社名">会社名</param>
        ''' <param name="カイシャメイ">カイシャメイ</param>
        ''' <param name="郵便番号">郵便番号</param>
        ''' <param name="備考">備考</param>
        ''' <param name="住所1">住所1</param>
        ''' <param name="住所2">住所2</param>
        ''' <param name="デフォルト見積内容">デフォルト見積内容</param>
        ''' <param name="デフォルト品名">デフォルト品名</param>
        ''' <param name="取引区分">取引区分</param>
        ''' <param name="営業担当者">営業担当者</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Insert顧客マスター(ByVal 得意先コード As String, _
                                        ByVal 会社名 As String, _
                                        ByVal カイシャメイ As String, _
                                        ByVal 郵便番号 As String, _
                                        ByVal 備考 As String, _
                                        ByVal 住所1 As String, _
                                        ByVal 住所2 As String, _
                                        ByVal デフォルト見積内容 As String, _
                                        ByVal デフォルト品名 As String, _
                                        ByVal 取引区分 As Integer, _
                                        ByVal 営業担当者 As String,
                                        ByVal 顧客区分 As String) As Boolean

            Dim result As Boolean = False

            Try

                Dim sql As String = String.Empty
                sql = sql & "Insert INTO 顧客マスター" & System.Environment.NewLine
                ' The column list puts 顧客区分 before 営業担当者, the reverse of the parameter order, and
                ' the VALUES below follow the column list.
                sql = sql & "( 顧客ID, 得意先コード, 会社名,  カイシャメイ, 郵便番号, 備考," & System.Environment.NewLine
                sql = sql & " 住所1, 住所2, デフォルト見積内容, デフォルト品名, 取引区分," & System.Environment.NewLine
                sql = sql & " 顧客区分, 営業担当者)" & System.Environment.NewLine
                sql = sql & " VALUES(" & System.Environment.NewLine
                ' The new 顧客ID is MAX(顧客ID)+1, read by a separate query just before this insert.
                ' With ids 1, 2 and 7 the new row gets 8, and on an empty table it gets 1.
                sql = sql & String.Format("{0}, ", Select顧客マスターForMAX顧客ID() + 1) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(得意先コード)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(会社名)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(カイシャメイ)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(郵便番号)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(備考)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(住所1)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(住所2)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(デフォルト見積内容)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(デフォルト品名)) & System.Environment.NewLine
                ' 取引区分 is an Integer written inside quotes, which PostgreSQL converts to the
                ' column's type.
                sql = sql & String.Format("'{0}', ", 取引区分) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(顧客区分)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}')", EscapeSql(営業担当者))

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("顧客マスター Insert 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "select"
        ''' <summary>
        ''' 顧客マスターのMAX顧客IDを返却します。
        ''' </summary>
        Public Function Select顧客マスターForMAX顧客ID() As Integer

            Dim rows As DataRowCollection
            Dim row As DataRow
            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim _tbl_dt As DataTable

            sql = String.Empty
            ' MAX over an empty table returns one NULL row, which the DBNull test below turns into
            ' 0, so adding 1 starts the ids at 1.
            sql = sql & "Select MAX(顧客ID) From 顧客マスター"

            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            _tbl_dt = New DataTable
            adapter.Fill(_tbl_dt)

            rows = _tbl_dt.Rows

            row = rows.Item(0)

            Dim result As Integer = 0

            If IsDBNull(row.ItemArray(0)) Then
                result = 0
            Else
                result = Integer.Parse(row.ItemArray(0).ToString)
            End If

            Return result

        End Function

        ''' <summary>
        ''' 顧客IDを元に検索します。
        ''' </summary>
        ''' <param name="顧客id">顧客id</param>
        ''' <returns>検索結果</returns>
        ''' <remarks></remarks>
        Public Function Select顧客マスターFor顧客id(ByVal 顧客id As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select *"
            sql = sql & " From 顧客マスター"
            sql = sql & " where ""顧客id"" = "
            ' 顧客id arrives as a String and is compared as a quoted, escaped literal that
            ' PostgreSQL converts to the column's type. The other methods compare the same column
            ' with a bare integer.
            sql = sql & String.Format("'{0}'", EscapeSql(顧客id))

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function


        '20120107追記
        ''' <summary>
        ''' 得意先コードを元に顧客マスターを検索します。
        ''' </summary>
        ''' <param name="得意先コード"></param>
        ''' <returns>DataRowCollection</returns>
        ''' <remarks></remarks>
        Public Function Select顧客マスターFor得意先コード(ByVal 得意先コード As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select *"
            sql = sql & " From 顧客マスター"
            sql = sql & " where ""得意先コード"" = "
            ' Exact match; if a code is stored more than once, all those rows come back.
            sql = sql & String.Format("'{0}'", EscapeSql(得意先コード))

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

#End Region

#Region "Update"
        ''' <summary>
        ''' 顧客マスターに更新を行います。
        ''' </summary>
        ''' <param name="顧客ID">顧客ID</param>
        ''' <param name="会社名">会社名</param>
        ''' <param name="カイシャメイ">カイシャメイ</param>
        ''' <param name="郵便番号">郵便番号</param>
        ''' <param name="備考">備考</param>
        ''' <param name="住所1">住所1</param>
        ''' <param name="住所2">住所2</param>
        ''' <param name="デフォルト見積内容">デフォルト見積内容</param>
        ''' <param name="デフォルト品名">デフォルト品名</param>
        ''' <param name="取引区分">取引区分</param>
        ''' <param name="得意先コード">得意先コード</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Update顧客マスター(ByVal 顧客ID As Integer, _
                                       ByVal 会社名 As String, _
                                       ByVal カイシャメイ As String, _
                                       ByVal 郵便番号 As String, _
                                       ByVal 備考 As String, _
                                       ByVal 住所1 As String, _
                                       ByVal 住所2 As String, _
                                       ByVal デフォルト見積内容 As String, _
                                       ByVal デフォルト品名 As String, _
                                       ByVal 取引区分 As String, _
                                       ByVal 得意先コード As String, _
                                       ByVal 営業担当者 As String,
                                       ByVal 顧客区分 As String) As Boolean

            Dim result = False

            Try

                '更新処理
                Dim sql As String = String.Empty
                sql = sql & "Update 顧客マスター" & System.Environment.NewLine
                sql = sql & " set" & System.Environment.NewLine
                ' Every column, including 得意先コード, is overwritten, and the row is chosen by 顧客id
                ' alone. Nothing for any text argument stores ''.
                sql = sql & String.Format("""会社名""='{0}', ", EscapeSql(会社名)) & System.Environment.NewLine
                sql = sql & String.Format("""カイシャメイ""='{0}', ", EscapeSql(カイシャメイ)) & System.Environment.NewLine
                sql = sql & String.Format("""住所1""='{0}', ", EscapeSql(住所1)) & System.Environment.NewLine
                sql = sql & String.Format("""住所2""='{0}', ", EscapeSql(住所2)) & System.Environment.NewLine
                sql = sql & String.Format("""郵便番号""='{0}', ", EscapeSql(郵便番号)) & System.Environment.NewLine
                sql = sql & String.Format("""デフォルト見積内容""='{0}', ", EscapeSql(デフォルト見積内容)) & System.Environment.NewLine
                sql = sql & String.Format("""デフォルト品名""='{0}', ", EscapeSql(デフォルト品名)) & System.Environment.NewLine
                sql = sql & String.Format("""備考""='{0}', ", EscapeSql(備考)) & System.Environment.NewLine
                sql = sql & String.Format("""取引区分""='{0}', ", EscapeSql(取引区分)) & System.Environment.NewLine
                sql = sql & String.Format("""得意先コード""='{0}', ", EscapeSql(得意先コード)) & System.Environment.NewLine
                sql = sql & String.Format("""顧客区分""='{0}', ", EscapeSql(顧客区分)) & System.Environment.NewLine
                sql = sql & String.Format("""営業担当者""='{0}'", EscapeSql(営業担当者)) & System.Environment.NewLine
                ' Exactly one row must match the quoted id; zero rows raises ApplicationException.
                sql = sql & String.Format(" where ""顧客id""='{0}'", 顧客ID) & System.Environment.NewLine

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("顧客マスター Update 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

#End Region

#Region "Delete"
        ''' <summary>
        ''' 顧客マスターから顧客ID、得意先コードを元に削除します。
        ''' </summary>
        ''' <param name="顧客ID">顧客ID</param>
        ''' <param name="得意先コード">得意先コード</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Delete顧客マスター(ByVal 顧客ID As Integer, ByVal 得意先コード As String) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 顧客マスター"
                ' Both the id and the code must match. A 得意先コード that no longer matches makes the
                ' delete affect 0 rows and raise ApplicationException.
                sql = sql & String.Format(" where ""顧客id""={0}", 顧客ID)
                sql = sql & String.Format(" and ""得意先コード""='{0}'", EscapeSql(得意先コード))

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("顧客マスター Delete 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

#End Region

#Region "Insert"
        ''' <summary>
        ''' 顧客担当者マスターにインサートするメソッドです
        ''' </summary>
        ''' <param name="担当者ID">担当者ID</param>
        ''' <param name="顧客ID">顧客ID</param>
        ''' <param name="部署名">部署名</param>
        ''' <param name="氏名">氏名</param>
        ''' <param name="電話番号">電話番号</param>
        ''' <param name="FAX番号">FAX番号</param>
        ''' <param name="電子メールアドレス">電子メールアドレス</param>
        ''' <returns>真偽値</returns>
        ''' <remarks></remarks>
        Public Function Insert顧客担当者マスター(ByVal 担当者ID As Integer, _
                                        ByVal 顧客ID As Integer, _
                                        ByVal 部署名 As String, _
                                        ByVal 氏名 As String, _
                                        ByVal 電話番号 As String, _
                                        ByVal FAX番号 As String, _
                                        ByVal 電子メールアドレス As String) As Boolean

            Dim result As Boolean = False

            Try

                Dim sql As String = String.Empty
                sql = sql & "Insert INTO 顧客担当者マスター"
                ' PostgreSQL folds unquoted names to lower case, so 担当者ID, 顧客ID and FAX番号 address
                ' columns 担当者id, 顧客id and fax番号. Those are the names Select顧客担当者マスターFor氏名昇順 reads
                ' back.
                sql = sql & "( 担当者ID, 顧客ID, 部署名, 氏名, 電話番号, FAX番号, 電子メールアドレス)"
                sql = sql & " VALUES("
                ' 担当者ID comes from the caller and is not generated here.
                ' Select顧客担当者マスターForMAX担当者IDWith顧客ID reports the current maximum for a customer.
                sql = sql & String.Format("{0}, ", 担当者ID)
                sql = sql & String.Format("{0}, ", 顧客ID)
                sql = sql & String.Format("'{0}', ", EscapeSql(部署名))
                sql = sql & String.Format("'{0}', ", EscapeSql(氏名))
                sql = sql & String.Format("'{0}', ", EscapeSql(電話番号))
                sql = sql & String.Format("'{0}', ", EscapeSql(FAX番号))
                sql = sql & String.Format("'{0}')", EscapeSql(電子メールアドレス))

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("顧客担当者マスター Insert 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "select"
        ''' <summary>
        ''' 読み込み後の担当者IDを取得します。
        ''' </summary>
        ''' <param name="顧客ID">顧客ID</param>
        ''' <returns>担当者ID</returns>
        ''' <remarks></remarks>
        Public Function Select顧客担当者マスターForMAX担当者IDWith顧客ID(ByVal 顧客ID As Integer) As Integer

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable
            Dim row As DataRow
            Dim rows As DataRowCollection
            Dim result As Integer

            sql = String.Empty
            ' The maximum is per customer: ids 1 and 3 under customer 10 give 3, whatever ids
            ' other customers' contacts use.
            sql = sql & "Select MAX(担当者ID) From 顧客担当者マスター"
            sql = sql & " where ""顧客id""="
            sql = sql & String.Format("{0}", 顧客ID)

            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            rows = dt.Rows

            row = rows.Item(0)


            result = 0
            ' A customer without contacts gives a NULL maximum, which is returned as 0.
            If row.ItemArray(0) IsNot DBNull.Value Then
                result = Integer.Parse(row.ItemArray(0).ToString)
            Else
                result = 0
            End If

            Return result

        End Function

        ''' <summary>
        ''' 担当者マスターの内容を顧客IDを元に取得します。
        ''' </summary>
        ''' <param name="顧客ID">顧客ID</param>
        ''' <returns>データテーブル</returns>
        ''' <remarks></remarks>
        Public Function Select顧客担当者マスターFor顧客ID(ByVal 顧客ID As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select 担当者ID, 部署名, 氏名, 電話番号, FAX番号, 電子メールアドレス"
            sql = sql & " From 顧客担当者マスター"
            sql = sql & " where ""顧客id"" = "
            sql = sql & String.Format("{0}", 顧客ID)
            ' Ordered by 担当者id. Columns not listed, such as 役職, are not loaded.
            sql = sql & " ORDER BY ""担当者id"""

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

#End Region

#Region "Delete"
        ''' <summary>
        ''' 顧客IDを元に顧客担当者マスターを削除します。
        ''' </summary>
        ''' <param name="顧客ID">顧客ID</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Delete顧客担当者マスター(ByVal 顧客ID As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 顧客担当者マスター"
                ' Removes every contact of the customer. It returns True whatever the count,
                ' including 0 when the customer had none.
                sql = sql & String.Format(" where ""顧客id""={0}", 顧客ID)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

#End Region

#Region "Update"
        ''' <summary>
        ''' 請求先マスターの更新を行います。
        ''' </summary>
        ''' <param name="請求先NO">請求先No</param>
        ''' <param name="請求先名">請求先名</param>
        ''' <param name="セイキュウサキメイ">セイキュウサキメイ</param>
        ''' <param name="郵便番号">郵便番号</param>
        ''' <param name="住所1">住所1</param>
        ''' <param name="住所2">住所2</param>
        ''' <param name="電話番号">電話番号</param>
        ''' <param name="FAX番号">FAX番号</param>
        ''' <param name="電子メールアドレス">電子メールアドレス</param>
        ''' <param name="営業担当者">営業担当者</param>
        ''' <param name="税率">税率</param>
        ''' <param name="端数処理">端数処理</param>
        ''' <param name="敬称">敬称</param>
        ''' <param name="締日1">締日1</param>
        ''' <param name="締日2">締日2</param>
        ''' <param name="課税方法">課税方法</param>
        ''' <param name="回収種別">回収種別</param>
        ''' <param name="回収予定月数">回収予定月数</param>
        ''' <param name="回収予定日数">回収予定日数</param>
        ''' <param name="専用伝票">専用伝票</param>
        ''' <param name="備考">備考</param>
        ''' <param name="所属部署">所属部署</param>
        ''' <param name="担当者名">担当者</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Update請求先マスター(ByVal 請求先NO As Integer, _
                                        ByVal 請求先名 As String, _
                                        ByVal セイキュウサキメイ As String, _
                                        ByVal 郵便番号 As String, _
                                        ByVal 住所1 As String, _
                                        ByVal 住所2 As String, _
                                        ByVal 電話番号 As String, _
                                        ByVal FAX番号 As String, _
                                        ByVal 電子メールアドレス As String, _
                                        ByVal 営業担当者 As Integer, _
                                        ByVal 税率 As Integer?, _
                                        ByVal 端数処理 As Integer, _
                                        ByVal 敬称 As Integer, _
                                        ByVal 締日1 As String, _
                                        ByVal 締日2 As String, _
                                        ByVal 課税方法 As Integer, _
                                        ByVal 回収種別 As String, _
                                        ByVal 回収予定月数 As Integer, _
                                        ByVal 回収予定日数 As Integer, _
                                        ByVal 専用伝票 As String, _
                                        ByVal 備考 As String, _
                                        ByVal 所属部署 As String, _
                                        ByVal 担当者名 As String) As Boolean

            Dim result = False


            Try

                '更新処理
                Dim sql As String = String.Empty
                sql = sql & "Update 請求先マスター"
                sql = sql & " set "
                ' All columns are overwritten from the arguments, and Nothing text becomes ''.
                ' Quoted names keep their case, so "FAX番号" must exist with upper-case FAX.
                sql = sql & String.Format("""請求先名""='{0}', ", EscapeSql(請求先名))
                sql = sql & String.Format("""セイキュウサキメイ""='{0}', ", EscapeSql(セイキュウサキメイ))
                sql = sql & String.Format("""郵便番号""='{0}', ", EscapeSql(郵便番号))
                sql = sql & String.Format("""住所1""='{0}', ", EscapeSql(住所1))
                sql = sql & String.Format("""住所2""='{0}', ", EscapeSql(住所2))
                sql = sql & String.Format("""電話番号""='{0}', ", EscapeSql(電話番号))
                sql = sql & String.Format("""FAX番号""='{0}', ", EscapeSql(FAX番号))
                sql = sql & String.Format("""電子メールアドレス""='{0}', ", EscapeSql(電子メールアドレス))
                ' 営業担当者 is an Integer written in quotes, which PostgreSQL converts to the column's
                ' type.
                sql = sql & String.Format("""営業担当者""='{0}', ", 営業担当者)
                If 税率.HasValue Then
                    sql = sql & String.Format("""税率""={0}, ", 税率)
                Else
                    sql = sql & String.Format("""税率""={0}, ", "Null")
                End If
                sql = sql & String.Format("""端数処理""={0}, ", 端数処理)
                sql = sql & String.Format("""敬称""={0}, ", 敬称)
                sql = sql & String.Format("""締日1""='{0}', ", EscapeSql(締日1))
                sql = sql & String.Format("""締日2""='{0}', ", EscapeSql(締日2))
                sql = sql & String.Format("""課税方法""={0}, ", 課税方法)
                sql = sql & String.Format("""回収種別""='{0}', ", EscapeSql(回収種別))
                sql = sql & String.Format("""回収予定月数""={0}, ", 回収予定月数)
                sql = sql & String.Format("""回収予定日数""={0}, ", 回収予定日数)
                sql = sql & String.Format("""専用伝票""='{0}', ", EscapeSql(専用伝票))
                sql = sql & String.Format("""備考""='{0}', ", EscapeSql(備考))
                sql = sql & String.Format("""所属部署""='{0}', ", EscapeSql(所属部署))
                sql = sql & String.Format("""担当者""='{0}'", EscapeSql(担当者名))
                ' The row count is not checked. An unknown 請求先no updates nothing and the method
                ' still returns True.
                sql = sql & String.Format(" where ""請求先no""={0}", 請求先NO)

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "Insert"
        ''' <summary>
        ''' 請求先マスターにインサートするメソッドです
        ''' </summary>
        ''' <param name="請求先NO">請求先NO</param>
        ''' <param name="請求先名">請求先名</param>
        ''' <param name="セイキュウサキメイ">セイキュウサキメイ</param>
        ''' <param name="郵便番号">郵便番号</param>
        ''' <param name="住所1">住所1</param>
        ''' <param name="住所2">住所2</param>
        ''' <param name="電話番号">電話番号</param>
        ''' <param name="FAX番号">FAX番号</param>
        ''' <param name="電子メールアドレス">電子メールアドレス</param>
        ''' <param name="営業担当者">営業担当者</param>
        ''' <param name="税率">税率</param>
        ''' <param name="端数処理">端数処理</param>
        ''' <param name="敬称">敬称</param>
        ''' <param name="締日1">締日1</param>
        ''' <param name="締日2">締日2</param>
        ''' <param name="課税方法">課税方法</param>
        ''' <param name="回収種別">回収種別</param>
        ''' <param name="回収予定月数">回収予定月数</param>
        ''' <param name="回収予定日数">回収予定</param>
        ''' <param name="専用伝票">専用伝票</param>
        ''' <param name="備考">備考</param>
        ''' <param name="所属部署">所属部署</param>
        ''' <param name="担当者名">担当者</param>
        ''' <returns>成否</returns>
        ''' <remarks></remarks>
        Public Function Insert請求先マスター(ByVal 請求先NO As Integer, _
                                        ByVal 請求先名 As String, _
                                        ByVal セイキュウサキメイ As String, _
                                        ByVal 郵便番号 As String, _
                                        ByVal 住所1 As String, _
                                        ByVal 住所2 As String, _
                                        ByVal 電話番号 As String, _
                                        ByVal FAX番号 As String, _
                                        ByVal 電子メールアドレス As String, _
                                        ByVal 営業担当者 As Integer, _
                                        ByVal 税率 As Integer?, _
                                        ByVal 端数処理 As Integer, _
                                        ByVal 敬称 As Integer, _
                                        ByVal 締日1 As String, _
                                        ByVal 締日2 As String, _
                                        ByVal 課税方法 As Integer, _
                                        ByVal 回収種別 As String, _
                                        ByVal 回収予定月数 As Integer, _
                                        ByVal 回収予定日数 As Integer, _
                                        ByVal 専用伝票 As String, _
                                        ByVal 備考 As String, _
                                        ByVal 所属部署 As String, _
                                        ByVal 担当者名 As String) As Boolean

            Dim result = False

            Try

                Dim sql As String = String.Empty
                sql = sql & "Insert INTO 請求先マスター" & System.Environment.NewLine
                ' The quoted "FAX番号" keeps its upper-case letters, while the unquoted names around
                ' it fold to lower case. So this table's column is exactly FAX番号, unlike the fax番号
                ' written by the 顧客担当者マスター insert.
                sql = sql & "( 請求先no, 請求先名, セイキュウサキメイ, 郵便番号, 住所1, 住所2, 電話番号, ""FAX番号"","
                sql = sql & " 電子メールアドレス, 営業担当者, 税率, 端数処理, 敬称, 締日1, 締日2, 課税方法, 回収種別, 回収予定月数,"
                sql = sql & " 回収予定日数, 専用伝票, 備考, 所属部署, 担当者)" & System.Environment.NewLine
                sql = sql & " VALUES(" & System.Environment.NewLine
                ' 請求先NO comes from the caller. Select請求先マスターForMAX請求先noWith請求先no draws the next
                ' value from 請求先マスター_請求先no_seq.
                sql = sql & String.Format("{0}, ", 請求先NO) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(請求先名)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(セイキュウサキメイ)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(郵便番号)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(住所1)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(住所2)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(電話番号)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(FAX番号)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(電子メールアドレス)) & System.Environment.NewLine
                sql = sql & String.Format("{0}, ", 営業担当者) & System.Environment.NewLine
                ' 税率 is NULL when absent and its integer value otherwise.
                If 税率.HasValue Then
                    sql = sql & String.Format("{0}, ", 税率) & System.Environment.NewLine
                Else
                    sql = sql & String.Format("{0}, ", "Null") & System.Environment.NewLine
                End If
                sql = sql & String.Format("{0}, ", 端数処理) & System.Environment.NewLine
                sql = sql & String.Format("{0}, ", 敬称) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(締日1)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(締日2)) & System.Environment.NewLine
                sql = sql & String.Format("{0}, ", 課税方法) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(回収種別)) & System.Environment.NewLine
                sql = sql & String.Format("{0}, ", 回収予定月数) & System.Environment.NewLine
                sql = sql & String.Format("{0}, ", 回収予定日数) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(専用伝票)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(備考)) & System.Environment.NewLine
                sql = sql & String.Format("'{0}', ", EscapeSql(所属部署)) & System.Environment.NewLine
                ' The newlines after each value only lay out the text; PostgreSQL treats them as
                ' whitespace.
                sql = sql & String.Format("'{0}')", EscapeSql(担当者名)) & System.Environment.NewLine
                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("請求先マスター Insert 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "select"
        ''' <summary>
        ''' MAX請求先noの1レコードを取り出します。
        ''' </summary>
        Public Function Select請求先マスターForMAX請求先no(ByVal 請求先no As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            ' Looks up one 請求先 by its number; an unknown number gives an empty collection.
            sql = sql & "Select *"
            sql = sql & " From 請求先マスター"
            sql = sql & " where ""請求先no"" = "
            sql = sql & String.Format("{0}", 請求先no)

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' MAX請求先noを返します。
        ''' </summary>
        Public Function Select請求先マスターForMAX請求先noWith請求先no() As Integer

            Dim rows As DataRowCollection
            Dim row As DataRow
            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim _tbl_dt As DataTable

            sql = String.Empty
            ' Draws the next value of 請求先マスター_請求先no_seq rather than reading a maximum, so each
            ' call advances the sequence whether or not a row is later inserted with it.
            sql = sql & "Select nextVal('請求先マスター_請求先no_seq')"

            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            _tbl_dt = New DataTable
            adapter.Fill(_tbl_dt)

            rows = _tbl_dt.Rows

            row = rows.Item(0)

            Dim result As Integer = 0

            If row.ItemArray(0) IsNot DBNull.Value Then
                result = Integer.Parse(row.ItemArray(0).ToString)
            Else
                result = 0
            End If

            Return result

        End Function

#End Region

#Region "Delete"
        ''' <summary>
        ''' 請求先マスターから請求先NOを元に削除します。
        ''' </summary>
        ''' <param name="請求先NO">請求先NO</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Delete請求先マスター(ByVal 請求先NO As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 請求先マスター"
                ' Deletes by number and returns True even when nothing matched. Rows in
                ' 顧客請求先組合せマスター that point at it are left as they are.
                sql = sql & String.Format(" where ""請求先no""={0}", 請求先NO)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

#End Region

#Region "顧客ランクマスター"

#Region "select"
        ''' <summary>
        ''' 顧客ランクマスターのランクID最大数を取得します。
        ''' </summary>
        ''' <returns>ランクID</returns>
        ''' <remarks></remarks>
        Public Function Select顧客ランクマスターForランクidMax() As Integer

            Dim rows As DataRowCollection
            Dim row As DataRow
            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim _tbl_dt As DataTable

            sql = String.Empty
            ' An empty table yields NULL, which is returned as 0, so Insert顧客ランクマスター's +1 starts
            ' the ids at 1.
            sql = sql & "SELECT MAX(ランクid) FROM 顧客ランクマスター"

            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            _tbl_dt = New DataTable
            adapter.Fill(_tbl_dt)

            rows = _tbl_dt.Rows

            row = rows.Item(0)

            Dim result As Integer = 0

            If row.ItemArray(0) IsNot DBNull.Value Then
                result = Integer.Parse(row.ItemArray(0).ToString)
            Else
                result = 0
            End If

            Return result

        End Function
#End Region

#Region "insert"
        ''' <summary>
        ''' 顧客ランクマスターにインサートするメソッドです
        ''' </summary>
        ''' <param name="顧客ID">顧客ID</param>
        ''' <param name="チャージID">チャージID</param>
        ''' <param name="ランク">ランク</param>
        ''' <param name="営業担当者ID">営業担当者ID</param>
        ''' <returns>真偽値</returns>
        ''' <remarks></remarks>
        Public Function Insert顧客ランクマスター(ByVal 顧客ID As Integer, _
                                        ByVal チャージID As Integer, _
                                        ByVal ランク As String, _
                                        ByVal 営業担当者ID As Integer) As Boolean

            Dim result As Boolean = False

            Try

                Dim sql As String = String.Empty
                sql = sql & "Insert INTO 顧客ランクマスター"
                sql = sql & "( ランクID, 顧客ID, チャージID, ランク, 営業担当者ID)"
                sql = sql & " VALUES("
                ' ランクID is MAX+1 read just before the insert: 9 when the highest existing id is 8.
                sql = sql & String.Format("{0}, ", Select顧客ランクマスターForランクidMax() + 1)
                sql = sql & String.Format("{0}, ", 顧客ID)
                sql = sql & String.Format("{0}, ", チャージID)
                sql = sql & String.Format("'{0}', ", EscapeSql(ランク))
                sql = sql & String.Format("{0})", 営業担当者ID)

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("顧客担当者マスター Insert 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#End Region

#Region "請求先マスター"
        ''' <summary>
        ''' 請求先マスターを全件取得します。
        ''' </summary>
        Public Function Select請求先マスター() As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            ' All billing destinations, ordered by number.
            sql = sql & "Select *"
            sql = sql & " From 請求先マスター"
            sql = sql & " ORDER BY ""請求先no"""

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 請求先noを元に請求先マスターを検索します。
        ''' </summary>
        Public Function Select請求先マスターFor請求先no(ByVal 請求先no As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select *"
            sql = sql & " From 請求先マスター"
            sql = sql & " where 請求先no ="
            sql = sql & String.Format("{0}", 請求先no)

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 顧客IDを元に請求先マスターを検索します。
        ''' </summary>
        Public Function Select請求先マスターFor顧客ID(ByVal 顧客ID As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select 請求先マスター.*"
            ' The comma join plus the where condition acts as an inner join. Only 請求先 rows linked
            ' to the customer in 顧客請求先組合せマスター come back, one per link.
            sql = sql & " From 請求先マスター, 顧客請求先組合せマスター"
            sql = sql & " where 請求先マスター.請求先no = 顧客請求先組合せマスター.請求先no"
            sql = sql & " and 顧客請求先組合せマスター.顧客id = "
            sql = sql & String.Format("{0}", 顧客ID)
            sql = sql & " ORDER BY ""請求先no"""

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function
#End Region

#Region "請求書管理テーブル"
        ''' <summary>
        ''' 伝票番号郡を元に有効な請求書番号を取得します。
        ''' </summary>
        Public Function Select請求書管理テーブルFor請求書番号(ByVal 伝票番号郡 As Integer()) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select DISTINCT 請求書番号" & System.Environment.NewLine
            sql = sql & " From 請求書管理テーブル" & System.Environment.NewLine
            ' Create伝票番号郡ForWhere supplies the where keyword, so the flag test below starts with
            ' and. The array must hold at least one number.
            sql = sql & Create伝票番号郡ForWhere(伝票番号郡) & System.Environment.NewLine
            ' Only invoice rows with 有効フラグ '1' count. DISTINCT collapses several slips on one
            ' invoice into a single 請求書番号.
            sql = sql & " and ""有効フラグ""='1'" & System.Environment.NewLine
            sql = sql & " ORDER BY ""請求書番号""" & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 伝票番号郡からwhere句を作成します。
        ''' </summary>
        Public Function Create伝票番号郡ForWhere(ByVal 伝票番号郡 As Integer()) As String

            Dim sql As String = String.Empty
            ' For {3, 7} the loop builds where "伝票番号"in( 3, 7, — then TrimEnd strips the final
            ' comma before ) is added, giving where "伝票番号"in( 3, 7). An empty array leaves in()
            ' with nothing inside, which PostgreSQL rejects as a syntax error.
            sql = sql & " where ""伝票番号""in("
            Dim 番号 As String
            For Each 伝票番号 As Integer In 伝票番号郡
                番号 = CStr(伝票番号)
                sql = String.Format("{0} {1},", sql, 番号)
            Next
            sql = sql.TrimEnd(","c)
            sql = sql & ")"

            Return sql

        End Function

        ''' <summary>
        ''' 請求書番号郡からwhere句を作成します。
        ''' </summary>
        Public Function Create請求書番号郡ForWhere(ByVal 請求書番号郡 As Integer()) As String

            Dim sql As String = String.Empty
            ' Same construction on 請求書番号: {12} gives where "請求書番号"in( 12). An empty array gives
            ' in(), which PostgreSQL rejects.
            sql = sql & " where ""請求書番号""in("
            Dim 番号 As String
            For Each 請求書番号 As Integer In 請求書番号郡
                番号 = CStr(請求書番号)
                sql = String.Format("{0} {1},", sql, 番号)
            Next
            sql = sql.TrimEnd(","c)
            sql = sql & ")"

            Return sql

        End Function

        ''' <summary>
        ''' 請求書番号を元に伝票番号を取得します。
        ''' </summary>
        Public Function select請求書管理テーブルGet伝票番号For請求書番号(ByVal 請求書番号 As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select" & System.Environment.NewLine
            sql = sql & " 伝票番号 " & System.Environment.NewLine
            sql = sql & "From" & System.Environment.NewLine
            sql = sql & " 請求書管理テーブル" & System.Environment.NewLine
            ' Returns every slip number recorded under the invoice, valid or not, since 有効フラグ is
            ' not checked.
            sql = sql & String.Format("where ""請求書番号""='{0}'", EscapeSql(請求書番号)) & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 請求書番号を元に有効フラグをOFFにします。
        ''' </summary>
        Public Function Update請求書管理テーブルSet有効フラグOFFFor請求書番号(ByVal 請求書番号 As String) As Boolean

            Dim result = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Update 請求書管理テーブル" & System.Environment.NewLine
                sql = sql & " set "
                ' Marks every row of the invoice invalid by writing '0'. It returns True even if
                ' no row had that number.
                sql = sql & String.Format("""有効フラグ""='{0}' ", "0") & System.Environment.NewLine
                sql = sql & String.Format("where ""請求書番号""='{0}'", EscapeSql(請求書番号)) & System.Environment.NewLine

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 伝票番号郡を元に有効フラグをOFFにします。
        ''' </summary>
        Public Function Update請求書管理テーブルSet有効フラグOFFFor伝票番号郡(ByVal 伝票番号郡 As Integer()) As Boolean

            Dim result = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Update 請求書管理テーブル" & System.Environment.NewLine
                sql = sql & " set "
                sql = sql & String.Format("""有効フラグ""='{0}' ", "0")
                ' The generated where clause ends the statement. Every invoice row for any listed
                ' slip is set to '0', whichever invoice it belongs to.
                sql = sql & Create伝票番号郡ForWhere(伝票番号郡)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 請求書管理テーブルの請求書番号に登録するNEXTVALを取得します。
        ''' </summary>
        Public Function Select請求書管理テーブルMax請求書番号() As Integer

            Dim rows As DataRowCollection
            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim _tbl_dt As DataTable
            Dim result As Integer

            sql = String.Empty
            ' Draws the next value of 請求書管理テーブル_請求書番号_seq; each call consumes one number.
            sql = sql & "Select nextVal('請求書管理テーブル_請求書番号_seq')"

            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            _tbl_dt = New DataTable
            adapter.Fill(_tbl_dt)

            rows = _tbl_dt.Rows

            result = 0
            If rows.Count = 0 Then
                result = 1
            Else
                Dim row As DataRow = rows.Item(0)
                ' Integer.Parse throws OverflowException once the sequence exceeds
                ' Integer.MaxValue.
                result = Integer.Parse(row.ItemArray(0).ToString)
            End If

            Return result

        End Function

        ''' <summary>
        ''' 請求書管理テーブルに伝票番号郡を登録し、請求書番号を返却します。
        ''' </summary>
        Public Function Insert請求書管理テーブル(ByVal 伝票番号郡 As Integer()) As Integer

            Dim 請求書番号 As Integer = 0

            ' The invoice number is drawn first, so every inserted row carries it and it can be
            ' returned. If the insert later fails, that sequence value stays used.
            Try
                請求書番号 = Select請求書管理テーブルMax請求書番号()

                Dim sql As String = String.Empty
                Dim 番号 As String
                sql = sql & "Insert INTO 請求書管理テーブル"
                sql = sql & "( 請求書番号, 伝票番号, 請求書発行日時, 有効フラグ)"
                sql = sql & " VALUES"
                ' Builds one multi-row VALUES list. For invoice 40 and slips {3, 7} it yields (40,
                ' 3, 'time', '1'),(40, 7, 'time', '1') once the last comma is trimmed. An empty
                ' array leaves a bare VALUES, which PostgreSQL rejects.
                For Each 伝票番号 As Integer In 伝票番号郡
                    番号 = CStr(伝票番号)
                    sql = sql & String.Format("({0}, ", 請求書番号)
                    sql = sql & String.Format("{0}, ", 番号)
                    ' DateTime.Now is read for each row, so rows can differ by a second if the
                    ' loop crosses a second boundary.
                    sql = sql & String.Format("'{0}', ", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                    sql = sql & String.Format("'{0}'),", "1")
                Next
                sql = sql.TrimEnd(","c)

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                ' The affected count is not checked; the invoice number is returned once the
                ' statement runs without error.
                oRet = oCmd.ExecuteNonQuery()

            Catch ex As Exception

                Throw ex
            End Try

            Return 請求書番号

        End Function
#End Region

#Region "顧客請求先組合せマスター"
        ''' <summary>
        ''' 顧客請求先組合せマスターにインサートします。
        ''' </summary>
        Public Function Insert顧客請求先組合せマスター(ByVal 顧客id As Integer, ByVal 請求先no As Integer) As Boolean

            Dim result As Boolean = False

            Try

                Dim sql As String = String.Empty
                sql = sql & "Insert INTO 顧客請求先組合せマスター"
                sql = sql & "( 顧客id, 請求先no)"
                sql = sql & " VALUES"
                sql = sql & String.Format("({0}, ", 顧客id)
                sql = sql & String.Format(" {0}),", 請求先no)
                ' TrimEnd drops the comma after the single value tuple, leaving VALUES(顧客id,
                ' 請求先no).
                sql = sql.TrimEnd(","c)

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("顧客請求先組合せマスター Insert 失敗")
                End If
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 顧客idを元に顧客請求先組合せマスターを削除します。
        ''' </summary>
        Public Function Delete顧客請求先組合せマスター(ByVal 顧客id As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 顧客請求先組合せマスター"
                sql = sql & String.Format(" where ""顧客id""={0}", 顧客id)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "見積データ"
        ''' <summary>
        ''' 見積番号を元に見積データを取得します。
        ''' </summary>
        Public Function Select見積データ関係For見積番号(ByVal 見積番号 As String()) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable
            Dim count As Integer

            'SQL設定
            sql = String.Empty
            ' No newline follows Select, but each column line begins with a space, so the text
            ' stays valid.
            sql = sql & "Select"
            sql = sql & " 見積明細テーブル.見積番号," & System.Environment.NewLine
            sql = sql & " 見積明細テーブル.品名," & System.Environment.NewLine
            sql = sql & " 見積明細テーブル.数量," & System.Environment.NewLine
            sql = sql & " 見積明細テーブル.単位," & System.Environment.NewLine
            sql = sql & " 見積明細テーブル.単価," & System.Environment.NewLine
            sql = sql & " 見積明細テーブル.詳細名称," & System.Environment.NewLine
            sql = sql & " 見積管理テーブル.備考," & System.Environment.NewLine
            sql = sql & " 見積管理テーブル.顧客id," & System.Environment.NewLine
            sql = sql & " 見積管理テーブル.請求先no," & System.Environment.NewLine
            sql = sql & " 見積管理テーブル.営業担当者," & System.Environment.NewLine
            sql = sql & " 売上項目マスター.売上項目id," & System.Environment.NewLine
            sql = sql & " 売上項目マスター.工程no," & System.Environment.NewLine
            sql = sql & " 売上項目マスター.工程名," & System.Environment.NewLine
            sql = sql & " 売上項目マスター.工程詳細no," & System.Environment.NewLine
            sql = sql & " 売上項目マスター.工程詳細名" & System.Environment.NewLine
            ' Inner join, so estimate lines come back only when their header exists in 見積管理テーブル.
            ' The left join to 売上項目マスター keeps lines whose 詳細 matches no item, with NULL item
            ' columns.
            sql = sql & " From 見積明細テーブル join 見積管理テーブル on 見積明細テーブル.見積番号 = 見積管理テーブル.見積番号" & System.Environment.NewLine
            sql = sql & " left join 売上項目マスター on 売上項目マスター.売上項目id = 見積明細テーブル.詳細" & System.Environment.NewLine
            sql = sql & " where 1=1" & System.Environment.NewLine
            count = 見積番号.Length
            ' The first number opens a parenthesis and later ones are joined with or. {Q1, Q2}
            ' adds and (見積管理テーブル.見積番号 = 'Q1' or 見積管理テーブル.見積番号 = 'Q2', and the closing parenthesis
            ' follows the loop. An empty array adds only the ), which PostgreSQL rejects.
            For i As Integer = 1 To count
                Dim 番号 As String = 見積番号(i - 1)
                If i = 1 Then
                    sql = sql & String.Format(" and (見積管理テーブル.見積番号 = '{0}'", EscapeSql(番号)) & System.Environment.NewLine
                Else
                    sql = sql & String.Format(" or 見積管理テーブル.見積番号 = '{0}'", EscapeSql(番号)) & System.Environment.NewLine
                End If
            Next
            sql = sql & ")" & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 指示書番号を元に見積データを取得します。
        ''' </summary>
        Public Function Select見積データ関係For指示書番号(ByVal 指示書番号 As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select"
            sql = sql & " 見積明細テーブル.見積番号," & System.Environment.NewLine
            sql = sql & " 見積明細テーブル.品名," & System.Environment.NewLine
            sql = sql & " 見積明細テーブル.数量," & System.Environment.NewLine
            sql = sql & " 見積明細テーブル.単位," & System.Environment.NewLine
            sql = sql & " 見積明細テーブル.単価," & System.Environment.NewLine
            sql = sql & " 見積明細テーブル.詳細名称," & System.Environment.NewLine
            sql = sql & " 見積管理テーブル.備考," & System.Environment.NewLine
            sql = sql & " 見積管理テーブル.顧客id," & System.Environment.NewLine
            sql = sql & " 見積管理テーブル.請求先no," & System.Environment.NewLine
            sql = sql & " 見積管理テーブル.営業担当者," & System.Environment.NewLine
            sql = sql & " 見積管理テーブル.小数点フラグ," & System.Environment.NewLine
            sql = sql & " 売上項目マスター.売上項目id," & System.Environment.NewLine
            sql = sql & " 売上項目マスター.工程no," & System.Environment.NewLine
            sql = sql & " 売上項目マスター.工程名," & System.Environment.NewLine
            sql = sql & " 売上項目マスター.工程詳細no," & System.Environment.NewLine
            sql = sql & " 業務マスター.指示書no," & System.Environment.NewLine
            sql = sql & " 業務マスター.見積書1no," & System.Environment.NewLine
            sql = sql & " 業務マスター.見積書2no," & System.Environment.NewLine
            sql = sql & " 業務マスター.見積書3no," & System.Environment.NewLine
            sql = sql & " 業務マスター.見積書4no," & System.Environment.NewLine
            sql = sql & " 業務マスター.担当者id," & System.Environment.NewLine
            sql = sql & " 業務マスター.売上連絡用メモ," & System.Environment.NewLine
            sql = sql & " 売上項目マスター.工程詳細名" & System.Environment.NewLine
            ' The comma joins plus the where conditions act as inner joins. A line appears only
            ' when its estimate is the 見積書no of a 業務マスター row with this 指示書no, and its 詳細 matches a
            ' 売上項目マスター row.
            sql = sql & " From 見積明細テーブル, 見積管理テーブル, 業務マスター, 売上項目マスター" & System.Environment.NewLine
            sql = sql & " where 業務マスター.見積書no = 見積管理テーブル.見積番号" & System.Environment.NewLine
            sql = sql & String.Format(" and (業務マスター.指示書no = '{0}')", EscapeSql(指示書番号)) & System.Environment.NewLine
            sql = sql & " and 見積明細テーブル.見積番号 = 見積管理テーブル.見積番号" & System.Environment.NewLine
            sql = sql & " and 売上項目マスター.売上項目id = 見積明細テーブル.詳細" & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function
#End Region

#Region "入金情報テーブル"
        ''' <summary>
        ''' 請求先noと入金日を元に入金情報テーブルを削除します。
        ''' </summary>
        Public Function Delete入金情報テーブル(ByVal 請求先no As Integer, ByVal 入金日 As Date) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 入金情報テーブル" & System.Environment.NewLine
                ' Deletes all payments of that 請求先 on that date, any number of rows. It returns
                ' True even when none existed.
                sql = sql & String.Format(" where ""請求先no""={0}", 請求先no) & System.Environment.NewLine
                sql = sql & String.Format(" and ""入金日""='{0}'", 入金日.ToString("yyyy-MM-dd")) & System.Environment.NewLine

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 入金日の期間を元に入金情報テーブルを削除します。
        ''' </summary>
        Public Function Delete入金情報テーブルFor開始入金日AND終了入金日(ByVal 開始入金日 As Date, ByVal 終了入金日 As Date) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 入金情報テーブル" & System.Environment.NewLine
                ' Both ends are inclusive and the range covers every 請求先; a start later than the
                ' end deletes nothing.
                sql = sql & String.Format(" where ""入金日"">='{0}'", 開始入金日.ToString("yyyy-MM-dd")) & System.Environment.NewLine
                sql = sql & String.Format(" and ""入金日""<='{0}'", 終了入金日.ToString("yyyy-MM-dd")) & System.Environment.NewLine

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 入金情報テーブルにインサートします。
        ''' </summary>
        Public Function Insert入金情報テーブル(ByVal 請求先no As Integer, _
                                        ByVal 入金日 As Date, _
                                        ByVal 入金金額 As Integer, _
                                        ByVal 登録者 As Integer, _
                                        ByVal 備考 As String) As Boolean

            Dim result As Boolean = False

            Try

                Dim sql As String = String.Empty
                sql = sql & "Insert INTO 入金情報テーブル"
                sql = sql & "( 請求先no, 入金日, 入金金額, 登録者, 備考, 登録日時)"
                sql = sql & " VALUES("
                sql = sql & String.Format("{0}, ", 請求先no)
                sql = sql & String.Format("'{0}', ", 入金日.ToString("yyyy-MM-dd"))
                sql = sql & String.Format("{0}, ", 入金金額)
                sql = sql & String.Format("{0}, ", 登録者)
                sql = sql & String.Format("'{0}', ", EscapeSql(備考))
                ' 登録日時 receives only the client's date as yyyy-MM-dd, with no time of day in the
                ' literal.
                sql = sql & String.Format("'{0}')", DateTime.Now.ToString("yyyy-MM-dd"))

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("入金情報テーブル Insert 失敗")
                End If
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "売上一覧"
        ''' <summary>
        ''' 売上一覧画面用の検索を行います。
        ''' </summary>
        Public Function Select売上一覧画面検索(ByVal 伝票番号 As Integer?, _
                                        ByVal 請求先no As String, _
                                        ByVal 開始伝票日付 As Date?, _
                                        ByVal 終了伝票日付 As Date?, _
                                        ByVal 開始請求日 As Date?, _
                                        ByVal 終了請求日 As Date?, _
                                        ByVal 開始入金予定日 As Date?, _
                                        ByVal 終了入金予定日 As Date?, _
                                        ByVal 伝票発行状態 As Integer?, _
                                        ByVal 指示書番号 As String, _
                                        ByVal 見積番号 As String, _
                                        ByVal 請求書発行 As Integer, _
                                        ByVal 請求書番号 As Integer?, _
                                        ByVal 削除済みも含める As Integer?, _
                                        ByVal 専用伝票 As Integer, _
                                        ByVal 通貨 As Integer, _
                                        ByVal 登録状態 As Integer?, _
                                        ByVal 送付状態 As Integer?) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            ' Produces one row per slip line through the inner join with 売上明細テーブル, so slips with
            ' no lines are not listed. A slip recorded in several invoice rows repeats its lines
            ' once per invoice row.
            sql = sql & "select" & System.Environment.NewLine
            sql = sql & " 売上明細テーブル.ドル単価, " & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.通貨フラグ, " & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.為替レート, " & System.Environment.NewLine
            sql = sql & " 請求書管理テーブル.有効フラグ, " & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.請求日, " & System.Environment.NewLine
            sql = sql & " 請求書管理テーブル.請求書番号," & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.伝票番号," & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.""顧客ID""," & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.見積番号," & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.送付状態," & System.Environment.NewLine
            sql = sql & " 顧客マスター.会社名," & System.Environment.NewLine
            sql = sql & " 顧客マスター.得意先コード," & System.Environment.NewLine
            sql = sql & " 請求先マスター.請求先no, " & System.Environment.NewLine
            sql = sql & " 請求先マスター.専用伝票, " & System.Environment.NewLine
            sql = sql & " 請求先マスター.請求先名," & System.Environment.NewLine
            sql = sql & " 請求先マスター.請求先no," & System.Environment.NewLine
            sql = sql & " 請求先マスター.端数処理," & System.Environment.NewLine
            sql = sql & " 請求先マスター.回収種別," & System.Environment.NewLine
            sql = sql & " 社員マスター.氏名," & System.Environment.NewLine
            sql = sql & " 売上明細テーブル.品名," & System.Environment.NewLine
            sql = sql & " 売上明細テーブル.単位," & System.Environment.NewLine
            sql = sql & " 売上明細テーブル.詳細内容," & System.Environment.NewLine
            sql = sql & " 売上明細テーブル.数量," & System.Environment.NewLine
            sql = sql & " 売上明細テーブル.単価," & System.Environment.NewLine
            sql = sql & " 売上明細テーブル.税込み単価," & System.Environment.NewLine
            sql = sql & " 売上明細テーブル.備考," & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.伝票日付," & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.伝票発行状態, " & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.課税方法, " & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.税区分, " & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.入金予定日, " & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.合計から値引" & System.Environment.NewLine
            sql = sql & " from 売上管理テーブル join 売上明細テーブル on 売上管理テーブル.伝票番号 = 売上明細テーブル.伝票番号" & System.Environment.NewLine
            sql = sql & " left join 請求書管理テーブル on 売上管理テーブル.伝票番号 = 請求書管理テーブル.伝票番号" & System.Environment.NewLine
            sql = sql & " left join 顧客マスター on 売上管理テーブル.""顧客ID"" = 顧客マスター.顧客id" & System.Environment.NewLine
            sql = sql & " left join 請求先マスター on 売上管理テーブル.請求先no = 請求先マスター.請求先no" & System.Environment.NewLine
            sql = sql & " left join 社員マスター on 売上管理テーブル.営業担当者 = 社員マスター.社員ID" & System.Environment.NewLine
            ' where 1=1, with a tab, lets each optional filter below begin with and.
            sql = sql & " where" & vbTab & "1=1" & System.Environment.NewLine
            If 伝票番号.HasValue Then
                sql = sql & String.Format(" and 売上管理テーブル.伝票番号 = {0}", 伝票番号.Value) & System.Environment.NewLine
            End If
            If Not String.IsNullOrEmpty(請求先no) Then
                ' The String argument 請求先no is matched as partial text against 請求先名, not compared
                ' with the number; empty means no filter.
                sql = sql & String.Format(" and 請求先マスター.請求先名 like ('%{0}%')", EscapeSql(請求先no)) & System.Environment.NewLine
            End If
            ' A date range applies only when both ends are given, and one end alone is ignored.
            ' Ends are inclusive, so 1 April to 30 April covers both days.
            If 開始伝票日付.HasValue AndAlso 終了伝票日付.HasValue Then
                sql = sql & String.Format(" and 売上管理テーブル.伝票日付 >= '{0}'", 開始伝票日付.Value.ToString("yyyy-MM-dd")) & System.Environment.NewLine
                sql = sql & String.Format(" and 売上管理テーブル.伝票日付 <= '{0}'", 終了伝票日付.Value.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            End If
            If 開始請求日.HasValue AndAlso 終了請求日.HasValue Then
                sql = sql & String.Format(" and 売上管理テーブル.請求日 >= '{0}'", 開始請求日.Value.ToString("yyyy-MM-dd")) & System.Environment.NewLine
                sql = sql & String.Format(" and 売上管理テーブル.請求日 <= '{0}'", 終了請求日.Value.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            End If
            If 開始入金予定日.HasValue AndAlso 終了入金予定日.HasValue Then
                sql = sql & String.Format(" and 売上管理テーブル.入金予定日 >= '{0}'", 開始入金予定日.Value.ToString("yyyy-MM-dd")) & System.Environment.NewLine
                sql = sql & String.Format(" and 売上管理テーブル.入金予定日 <= '{0}'", 終了入金予定日.Value.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            End If
            ' 伝票発行状態 2, like Nothing, means no filter; any other value must match exactly.
            If 伝票発行状態.HasValue AndAlso 伝票発行状態.Value <> 2 Then
                sql = sql & String.Format(" and 売上管理テーブル.伝票発行状態 = {0}", 伝票発行状態.Value) & System.Environment.NewLine
            End If
            If Not String.IsNullOrEmpty(指示書番号) Then
                sql = sql & String.Format(" and 売上管理テーブル.指示書番号 like ('%{0}%')", EscapeSql(指示書番号)) & System.Environment.NewLine
            End If
            If Not String.IsNullOrEmpty(見積番号) Then
                sql = sql & String.Format(" and 売上管理テーブル.見積番号 like ('%{0}%')", EscapeSql(見積番号)) & System.Environment.NewLine
            End If
            ' 請求書発行 1 means invoiced: a specific 請求書番号 when one is given, otherwise any. 2 means
            ' not invoiced. 3 filters by 請求書番号 only when a number is supplied. Other values apply
            ' no filter.
            If 請求書発行 = 1 Then
                If 請求書番号.HasValue Then
                    sql = sql & String.Format(" and 請求書管理テーブル.請求書番号 = {0}", 請求書番号.Value) & System.Environment.NewLine
                Else
                    sql = sql & String.Format(" and 請求書管理テーブル.請求書番号 is not null") & System.Environment.NewLine
                End If
            ElseIf 請求書発行 = 2 Then
                sql = sql & String.Format(" and 請求書管理テーブル.請求書番号 is null") & System.Environment.NewLine
            ElseIf 請求書発行 = 3 Then
                If 請求書番号.HasValue Then
                    sql = sql & String.Format(" and 請求書管理テーブル.請求書番号 = {0}", 請求書番号) & System.Environment.NewLine
                Else
                    '何もしない
                End If
            End If
            ' 専用伝票 1 keeps 請求先 with 専用伝票 '1', 2 keeps '0', and 3 or any other value keeps all.
            If 専用伝票 = 1 Then
                sql = sql & String.Format(" and 請求先マスター.専用伝票 = '{0}'", 1) & System.Environment.NewLine
            ElseIf 専用伝票 = 2 Then
                sql = sql & String.Format(" and 請求先マスター.専用伝票 = '{0}'", 0) & System.Environment.NewLine
            ElseIf 専用伝票 = 3 Then
                '何もしない
            End If
            ' 通貨 1 selects 通貨フラグ '0' and 2 selects '1', one apart between the argument and the
            ' flag. Other values apply no currency filter.
            If 通貨 = 1 Then
                sql = sql & String.Format(" and 売上管理テーブル.通貨フラグ = '{0}'", 0) & System.Environment.NewLine
            ElseIf 通貨 = 2 Then
                sql = sql & String.Format(" and 売上管理テーブル.通貨フラグ = '{0}'", 1) & System.Environment.NewLine
            ElseIf 通貨 = 3 Then
                '何もしない
            End If
            ' The nullable 登録状態 and 送付状態 filter only when set, and String.Format prints the
            ' underlying integer.
            If 登録状態.HasValue Then
                sql = sql & String.Format(" and 売上管理テーブル.登録状態 = {0}", 登録状態) & System.Environment.NewLine
            Else
                '何もしない
            End If
            If 送付状態.HasValue Then
                sql = sql & String.Format(" and 売上管理テーブル.送付状態 = {0}", 送付状態) & System.Environment.NewLine
            Else
                '何もしない
            End If
            ' PostgreSQL puts NULLs first in DESC order, so lines without an invoice come first,
            ' followed by the rest from the highest invoice number down.
            sql = sql & " order by 請求書管理テーブル.請求書番号" & System.Environment.NewLine
            sql = sql & " desc"

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 伝票番号を元に売上管理テーブルを削除します。
        ''' </summary>
        Public Function Delete売上管理テーブルFrom伝票番号(ByVal 伝票番号 As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 売上管理テーブル"
                ' Removes the slip header and returns True even if no row had that number. Lines
                ' and invoice rows are removed by the two methods that follow.
                sql = sql & String.Format(" where ""伝票番号""='{0}'", 伝票番号)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 伝票番号を元に売上明細テーブルを削除します。
        ''' </summary>
        Public Function Delete売上明細テーブルFrom伝票番号(ByVal 伝票番号 As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 売上明細テーブル"
                ' All lines of the slip go at once, and the count is not checked.
                sql = sql & String.Format(" where ""伝票番号""='{0}'", 伝票番号)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 伝票番号を元に請求書管理テーブルを削除します。
        ''' </summary>
        Public Function Delete請求書管理テーブルFrom伝票番号(ByVal 伝票番号 As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 請求書管理テーブル"
                ' Removes every invoice row that references this slip; rows for other slips on the
                ' same invoice remain.
                sql = sql & String.Format(" where ""伝票番号""='{0}'", 伝票番号)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "売上項目マスター"
        ''' <summary>
        ''' 売上項目idを元に売上項目マスターを検索します。
        ''' </summary>
        Public Function Select売上項目マスターFor売上項目id(ByVal 売上項目id As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select *"
            sql = sql & " From 売上項目マスター"
            ' The quoted integer is converted by PostgreSQL for the comparison; an unknown id
            ' gives an empty collection.
            sql = sql & String.Format(" where ""売上項目id""='{0}'", 売上項目id)

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            ' The key on 売上項目id enables dt.Rows.Find(id), and setting it throws if the result held
            ' duplicate ids.
            dt.PrimaryKey = New DataColumn() {dt.Columns.Item("売上項目id")}

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 売上項目マスターを全件取得します。
        ''' </summary>
        Public Function Select売上項目マスター() As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select *"
            sql = sql & " From 売上項目マスター"
            sql = sql & " ORDER by ""売上項目id"""

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            ' With the key set, callers can Find any item by 売上項目id in the full list instead of
            ' scanning it.
            dt.PrimaryKey = New DataColumn() {dt.Columns.Item("売上項目id")}

            Return dt.Rows

        End Function
#End Region

#Region "売上マスター"
        ''' <summary>
        ''' 伝票番号を元に売上マスターを検索します。
        ''' </summary>
        Public Function Select売上マスターFor伝票番号(ByVal 伝票番号 As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select *"
            sql = sql & " From 売上マスター"
            ' Bare integer comparison; every 売上マスター row for the slip is returned.
            sql = sql & String.Format(" where ""伝票番号""={0}", 伝票番号)

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 売上マスターのMAX売上idを取得します。
        ''' </summary>
        Public Function Select売上マスターMAX売上id() As Integer

            Dim rows As DataRowCollection
            Dim row As DataRow
            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim _tbl_dt As DataTable

            sql = String.Empty
            ' An empty 売上マスター gives a NULL maximum, which is returned as 0.
            sql = sql & "Select MAX(売上id)"
            sql = sql & " From 売上マスター"

            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            _tbl_dt = New DataTable
            adapter.Fill(_tbl_dt)

            rows = _tbl_dt.Rows

            row = rows.Item(0)

            Dim result As Integer = 0

            If IsDBNull(row.ItemArray(0)) Then
                result = 0
            Else
                result = Integer.Parse(row.ItemArray(0).ToString)
            End If

            Return result

        End Function

        ''' <summary>
        ''' 売上マスターにインサートします。
        ''' </summary>
        Public Function Insert売上マスター(ByVal 売上id As Integer, _
                                        ByVal 業務id As Integer, _
                                        ByVal 業務詳細id As Integer, _
                                        ByVal 入力社員id As Integer, _
                                        ByVal その他 As String, _
                                        ByVal 作成者id As Integer, _
                                        ByVal 確認者id As Integer, _
                                        ByVal 伝票 As Boolean, _
                                        ByVal 入金 As Boolean, _
                                        ByVal 伝票番号 As Integer, _
                                        ByVal 入力日 As Date) As Boolean

            Dim result As Boolean = False

            Try

                Dim sql As String = String.Empty
                sql = sql & "Insert INTO 売上マスター"
                sql = sql & "( 売上id, 業務id, 業務詳細id, 入力社員id, 入力日, その他, 作成者id, 確認者id, 伝票, 入金, 伝票番号)"
                sql = sql & " VALUES("
                sql = sql & String.Format("{0}, ", 売上id)
                sql = sql & String.Format("{0}, ", 業務id)
                sql = sql & String.Format("{0}, ", 業務詳細id)
                sql = sql & String.Format("{0}, ", 入力社員id)
                ' 入力日 is formatted with the current culture's default date-time text, not
                ' yyyy-MM-dd, so PostgreSQL must be able to parse that text.
                sql = sql & String.Format("'{0}', ", 入力日)
                sql = sql & String.Format("'{0}', ", EscapeSql(その他))
                sql = sql & String.Format("{0}, ", 作成者id)
                sql = sql & String.Format("{0}, ", 確認者id)
                ' Booleans print as True or False, which PostgreSQL accepts unquoted as boolean
                ' literals.
                sql = sql & String.Format("{0}, ", 伝票)
                sql = sql & String.Format("{0}, ", 入金)
                sql = sql & String.Format("{0})", 伝票番号)

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("売上マスター Insert 失敗")
                End If
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 伝票番号を元に売上マスターを削除します。
        ''' </summary>
        Public Function Delete売上マスターFor伝票番号(ByVal 伝票番号 As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 売上マスター"
                sql = sql & String.Format(" where ""伝票番号""={0}", 伝票番号)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 売上idを元に売上マスターを削除します。
        ''' </summary>
        Public Function Delete売上マスターFor売上id(ByVal 売上id As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 売上マスター"
                sql = sql & String.Format(" where ""売上id""={0}", 売上id)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "売上詳細マスター"
        ''' <summary>
        ''' 売上詳細マスターにインサートします。
        ''' </summary>
        Public Function Insert売上詳細マスター(ByVal 売上詳細id As Integer, _
                                        ByVal 売上id As Integer, _
                                        ByVal 工程no As Integer, _
                                        ByVal 工程 As String, _
                                        ByVal 工程詳細no As Integer, _
                                        ByVal 工程詳細 As String, _
                                        ByVal 数量 As Integer, _
                                        ByVal アットマーク As Double, _
                                        ByVal マイナス調整金額 As Integer, _
                                        ByVal プラス調整金額 As Integer, _
                                        ByVal 備考 As String) As Boolean

            Dim result As Boolean = False

            Try

                Dim sql As String = String.Empty
                sql = sql & "Insert INTO 売上詳細マスター"
                ' Most column names are double-quoted. @, －調整金額 and ＋調整金額 contain characters not
                ' allowed in an unquoted identifier, and quoting also keeps names exactly as
                ' written. 備考 alone is unquoted.
                sql = sql & "( ""売上詳細id"", ""売上id"", ""工程no"", ""工程"", ""工程詳細no"", ""工程詳細"", ""数量"", ""@"", ""－調整金額"", ""＋調整金額"", 備考)"
                sql = sql & " VALUES("
                sql = sql & String.Format("{0}, ", 売上詳細id)
                sql = sql & String.Format("{0}, ", 売上id)
                sql = sql & String.Format("{0}, ", 工程no)
                sql = sql & String.Format("'{0}', ", EscapeSql(工程))
                sql = sql & String.Format("{0}, ", 工程詳細no)
                sql = sql & String.Format("'{0}', ", EscapeSql(工程詳細))
                sql = sql & String.Format("{0}, ", 数量)
                ' アットマーク goes into the @ column. As a Double it is printed with the current
                ' culture, so it relies on a period as the decimal separator.
                sql = sql & String.Format("{0}, ", アットマーク)
                sql = sql & String.Format("{0}, ", マイナス調整金額)
                sql = sql & String.Format("{0}, ", プラス調整金額)
                sql = sql & String.Format("'{0}')", EscapeSql(備考))

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer
                oRet = oCmd.ExecuteNonQuery()
                '成否 
                If oRet = 1 Then
                    result = True
                Else
                    Throw New ApplicationException("売上詳細マスター Insert 失敗")
                End If
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 売上idを元に売上詳細マスターを削除します。
        ''' </summary>
        Public Function Delete売上詳細マスターFor売上id(ByVal 売上id As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 売上詳細マスター"
                ' Removes every detail row of one 売上id and returns True whatever the count.
                sql = sql & String.Format(" where ""売上id""={0}", 売上id)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 売上詳細idを元に売上詳細マスターを削除します。
        ''' </summary>
        Public Function Delete売上詳細マスターFor売上詳細id(ByVal 売上詳細id As Integer) As Boolean

            Dim result As Boolean = False

            Try
                Dim sql As String = String.Empty
                Dim oCmd As NpgsqlCommand
                Dim oRet As Integer

                sql = sql & "Delete from 売上詳細マスター"
                ' Deletes by 売上詳細id and returns True even when nothing matched.
                sql = sql & String.Format(" where ""売上詳細id""={0}", 売上詳細id)

                oCmd = New NpgsqlCommand(sql, _con)

                '実行 
                oRet = oCmd.ExecuteNonQuery()
                result = True

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' 売上詳細マスターのMAX売上詳細idを取得します。
        ''' </summary>
        Public Function Select売上詳細マスターMAX売上詳細id() As Integer

            Dim rows As DataRowCollection
            Dim row As DataRow
            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim _tbl_dt As DataTable

            sql = String.Empty
            ' A NULL maximum on an empty table is returned as 0; otherwise the highest id in use.
            sql = sql & "Select MAX(売上詳細id)"
            sql = sql & " From 売上詳細マスター"

            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            _tbl_dt = New DataTable
            adapter.Fill(_tbl_dt)

            rows = _tbl_dt.Rows

            row = rows.Item(0)

            Dim result As Integer = 0

            If IsDBNull(row.ItemArray(0)) Then
                result = 0
            Else
                result = Integer.Parse(row.ItemArray(0).ToString)
            End If

            Return result

        End Function

        ''' <summary>
        ''' 売上詳細idを元に売上詳細マスターを検索します。
        ''' </summary>
        Public Function Selec売上詳細マスターFor売上詳細id(ByVal 売上詳細id As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select *"
            sql = sql & " From 売上詳細マスター"
            ' Bare integer comparison; an unknown id gives an empty collection.
            sql = sql & String.Format(" where ""売上詳細id""={0}", 売上詳細id)

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function
#End Region

#Region "業務マスター"
        ''' <summary>
        ''' 見積書noを元に業務マスターを検索します。
        ''' </summary>
        Public Function Select業務マスターFor見積書no(ByVal 見積書no As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select *"
            sql = sql & " From 業務マスター"
            ' Exact match on 見積書no; several 業務マスター rows sharing it all come back.
            sql = sql & String.Format(" where 見積書no='{0}'", EscapeSql(見積書no))

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 指示書番号を元に業務マスターを検索します。
        ''' </summary>
        Public Function Select業務マスターFor指示書番号(ByVal 指示書番号 As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select *"
            sql = sql & " From 業務マスター"
            ' Exact match on 指示書no, returning every column of each matching row.
            sql = sql & String.Format(" where 指示書no='{0}'", EscapeSql(指示書番号))

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 指示書番号が業務マスターに存在する場合、Trueを返却します。
        ''' </summary>
        Public Function is業務マスターFor指示書番号(ByVal 指示書番号 As String) As Boolean

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable
            Dim rows As DataRowCollection
            Dim result As Boolean = False

            'SQL設定
            sql = String.Empty
            ' Only the 指示書no column is loaded, because only existence is tested.
            sql = sql & "Select 指示書no" & System.Environment.NewLine
            sql = sql & " from 業務マスター" & System.Environment.NewLine
            sql = sql & String.Format(" where 指示書no = '{0}'", EscapeSql(指示書番号)) & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            rows = dt.Rows

            ' True for one or more rows with that 指示書no.
            If rows.Count > 0 Then
                result = True
            Else
                result = False
            End If

            Return result

        End Function
#End Region

#Region "売上一覧検索パターンテーブル"
        ''' <summary>
        ''' 売上一覧検索パターンテーブルを全件取得します。
        ''' </summary>
        Public Function Select売上一覧検索パターンテーブル() As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            ' No ORDER BY, so the rows arrive in no guaranteed order.
            sql = sql & "Select *"
            sql = sql & " From 売上一覧検索パターンテーブル"

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function
#End Region

#Region "見積管理テーブル"
        ''' <summary>
        ''' 見積番号を元に見積管理テーブルを検索します。
        ''' </summary>
        Public Function Select見積管理テーブルFor見積番号(ByVal 見積番号 As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select *" & System.Environment.NewLine
            sql = sql & " From 見積管理テーブル" & System.Environment.NewLine
            ' Fetches the header of one estimate by exact 見積番号; Select見積明細テーブルFor見積番号 returns its
            ' lines.
            sql = sql & String.Format(" where ""見積番号""='{0}'", EscapeSql(見積番号)) & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 見積番号を元に見積明細テーブルを検索します。
        ''' </summary>
        Public Function Select見積明細テーブルFor見積番号(ByVal 見積番号 As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select *" & System.Environment.NewLine
            sql = sql & " From 見積明細テーブル" & System.Environment.NewLine
            ' Lines of the estimate with no ORDER BY, so their order is not guaranteed.
            sql = sql & String.Format(" where ""見積番号""='{0}'", EscapeSql(見積番号)) & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function
#End Region

#Region "消費税テーブル"
        ''' <summary>
        ''' 納品日に適用される消費税を取得します。
        ''' </summary>
        Public Function Select消費税テーブル(ByVal 納品日 As Date) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select 消費税, 税率, 税" & System.Environment.NewLine
            sql = sql & " From 消費税テーブル" & System.Environment.NewLine
            sql = sql & " where 1=1" & System.Environment.NewLine
            ' Both bounds are inclusive, so a 納品日 equal to 税開始日付 or 税終了日付 matches. No matching
            ' period gives no rows, and overlapping periods give several.
            sql = sql & String.Format(" and 税開始日付 <= '{0}'", 納品日.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            sql = sql & String.Format(" and 税終了日付 >= '{0}'", 納品日.ToString("yyyy-MM-dd")) & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function
#End Region

#Region "請求・入金集計"
        ''' <summary>
        ''' ドル通貨の請求金額合計を取得します。
        ''' </summary>
        Public Function Select請求金額合計Forドル通貨(ByVal 請求日 As Date, ByVal 請求先no As Integer, ByVal 送付状態 As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select " & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.""請求先no""" & System.Environment.NewLine
            sql = sql & " ,請求先マスター.請求先名" & System.Environment.NewLine
            ' Sums 数量 times 税込み単価 over all matching lines. GROUP BY on the 請求先 gives at most one
            ' row, and when no slip matches there is no row at all rather than a zero.
            sql = sql & " ,sum(売上明細テーブル.数量*売上明細テーブル.税込み単価)as 金額" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 売上管理テーブル join 売上明細テーブル on 売上管理テーブル.伝票番号 = 売上明細テーブル.伝票番号" & System.Environment.NewLine
            sql = sql & " left join 請求先マスター on 売上管理テーブル.請求先no = 請求先マスター.請求先no" & System.Environment.NewLine
            sql = sql & "where 1=1" & System.Environment.NewLine
            ' 請求日 up to and including the given date, with no lower bound, so the total covers all
            ' earlier slips as well.
            sql = sql & String.Format(" and" & vbTab & "売上管理テーブル.請求日 <= '{0}'", 請求日.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            ' Picks slips by 通貨フラグ '1'. The 2nd variant instead picks lines that have a ドル単価 and
            ' sums that price.
            sql = sql & " and 売上管理テーブル.通貨フラグ = '1'" & System.Environment.NewLine
            sql = sql & String.Format(" and" & vbTab & "売上管理テーブル.請求先no = {0}", 請求先no) & System.Environment.NewLine
            sql = sql & String.Format(" and 売上管理テーブル.送付状態 = {0}", 送付状態) & System.Environment.NewLine
            sql = sql & " group by 売上管理テーブル.請求先no,請求先マスター.請求先名" & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' ドル単価による請求金額合計を取得します。
        ''' </summary>
        Public Function Select請求金額合計Forドル通貨2nd(ByVal 請求日 As Date, ByVal 請求先no As Integer, ByVal 送付状態 As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select " & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.""請求先no""" & System.Environment.NewLine
            sql = sql & " ,請求先マスター.請求先名" & System.Environment.NewLine
            ' Sums 数量 times ドル単価 for lines that have a ドル単価, whatever the slip's 通貨フラグ; 3 units at
            ' 2.5 add 7.5.
            sql = sql & " ,sum(売上明細テーブル.数量*売上明細テーブル.ドル単価)as 金額" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 売上管理テーブル join 売上明細テーブル on 売上管理テーブル.伝票番号 = 売上明細テーブル.伝票番号" & System.Environment.NewLine
            sql = sql & " left join 請求先マスター on 売上管理テーブル.請求先no = 請求先マスター.請求先no" & System.Environment.NewLine
            sql = sql & "where 1=1" & System.Environment.NewLine
            sql = sql & String.Format(" and" & vbTab & "売上管理テーブル.請求日 <= '{0}'", 請求日.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            sql = sql & " and    売上明細テーブル.ドル単価 is not null" & System.Environment.NewLine
            sql = sql & String.Format(" and" & vbTab & "売上管理テーブル.請求先no = {0}", 請求先no) & System.Environment.NewLine
            sql = sql & String.Format(" and 売上管理テーブル.送付状態 = {0}", 送付状態) & System.Environment.NewLine
            sql = sql & " group by 売上管理テーブル.請求先no,請求先マスター.請求先名" & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 請求金額合計を取得します。
        ''' </summary>
        Public Function Select請求金額合計(ByVal 請求日 As Date, ByVal 請求先no As Integer, ByVal 送付状態 As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select " & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.""請求先no""" & System.Environment.NewLine
            sql = sql & " ,請求先マスター.請求先名" & System.Environment.NewLine
            sql = sql & " ,sum(売上明細テーブル.数量*売上明細テーブル.税込み単価) as 金額" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 売上管理テーブル join 売上明細テーブル on 売上管理テーブル.伝票番号 = 売上明細テーブル.伝票番号" & System.Environment.NewLine
            sql = sql & " left join 請求先マスター on 売上管理テーブル.請求先no = 請求先マスター.請求先no" & System.Environment.NewLine
            sql = sql & "where 1=1" & System.Environment.NewLine
            sql = sql & String.Format(" and 売上管理テーブル.請求日 <= '{0}'", 請求日.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            ' The complement of the 2nd variant: lines with no ドル単価 are summed at 税込み単価. Each line
            ' of a 請求先 falls into exactly one of these two totals.
            sql = sql & " and 売上明細テーブル.ドル単価 is null" & System.Environment.NewLine
            sql = sql & String.Format(" and 売上管理テーブル.請求先no = {0}", 請求先no) & System.Environment.NewLine
            sql = sql & String.Format(" and 売上管理テーブル.送付状態 = {0}", 送付状態) & System.Environment.NewLine
            sql = sql & " group by 売上管理テーブル.請求先no,請求先マスター.請求先名" & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 入金金額合計を取得します。
        ''' </summary>
        Public Function Select入金金額合計(ByVal 入金日 As Date, ByVal 請求先no As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select " & System.Environment.NewLine
            sql = sql & " 入金情報テーブル.""請求先no""," & System.Environment.NewLine
            sql = sql & " 請求先マスター.請求先名," & System.Environment.NewLine
            ' Total payments of the 請求先 up to and including 入金日; no recorded payment gives no row.
            sql = sql & " sum(入金情報テーブル.入金金額) as 金額" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 入金情報テーブル left join 請求先マスター on 入金情報テーブル.請求先no = 請求先マスター.請求先no" & System.Environment.NewLine
            sql = sql & "where 1=1" & System.Environment.NewLine
            sql = sql & String.Format(" and" & vbTab & "入金情報テーブル.入金日 <= '{0}'", 入金日.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            sql = sql & String.Format(" and" & vbTab & "入金情報テーブル.請求先no = {0}", 請求先no) & System.Environment.NewLine
            sql = sql & " group by 入金情報テーブル.請求先no, 請求先マスター.請求先名" & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 入金予定情報を取得します。
        ''' </summary>
        Public Function Select入金予定情報(ByVal 入金予定開始日 As Date, ByVal 入金予定終了日 As Date, ByVal 請求先no As Integer, ByVal 送付対象 As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select" & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.請求先no" & System.Environment.NewLine
            sql = sql & " ,請求先マスター.請求先名" & System.Environment.NewLine
            sql = sql & " ,顧客マスター.会社名" & System.Environment.NewLine
            sql = sql & " ,売上管理テーブル.請求日" & System.Environment.NewLine
            sql = sql & " ,売上管理テーブル.入金予定日" & System.Environment.NewLine
            ' The left join keeps slips without lines. A group made only of such slips sums
            ' nothing but NULLs, so its 請求金額 is NULL.
            sql = sql & " ,sum(売上明細テーブル.税込み単価*売上明細テーブル.数量) as 請求金額" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 売上管理テーブル" & System.Environment.NewLine
            sql = sql & " left join 売上明細テーブル on (売上管理テーブル.伝票番号 = 売上明細テーブル.伝票番号)" & System.Environment.NewLine
            sql = sql & " left join 請求先マスター on (売上管理テーブル.請求先no = 請求先マスター.請求先no)" & System.Environment.NewLine
            sql = sql & " left join 顧客マスター on (売上管理テーブル.""顧客ID"" = 顧客マスター.顧客ID)" & System.Environment.NewLine
            sql = sql & "where 1=1" & System.Environment.NewLine
            sql = sql & String.Format(" and 売上管理テーブル.入金予定日 >= '{0}'", 入金予定開始日.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            sql = sql & String.Format(" and 売上管理テーブル.入金予定日 <= '{0}'", 入金予定終了日.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            sql = sql & String.Format(" and 売上管理テーブル.送付状態 = {0}", 送付対象) & System.Environment.NewLine
            ' -1 means every 請求先; any other value restricts rows to that one.
            If 請求先no <> -1 Then
                sql = sql & String.Format(" and" & vbTab & "売上管理テーブル.請求先no = {0}", 請求先no) & System.Environment.NewLine
            End If
            ' Slips with the same 請求先, company, 請求日 and 入金予定日 are combined into one row and one
            ' amount.
            sql = sql & "group by" & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.請求先no" & System.Environment.NewLine
            sql = sql & " ,請求先マスター.請求先名" & System.Environment.NewLine
            sql = sql & " ,顧客マスター.会社名" & System.Environment.NewLine
            sql = sql & " ,売上管理テーブル.請求日" & System.Environment.NewLine
            sql = sql & " ,売上管理テーブル.入金予定日" & System.Environment.NewLine
            sql = sql & "order by" & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.請求先no" & System.Environment.NewLine
            sql = sql & " ,請求先マスター.請求先名" & System.Environment.NewLine
            sql = sql & " ,顧客マスター.会社名" & System.Environment.NewLine
            sql = sql & " ,売上管理テーブル.請求日" & System.Environment.NewLine
            sql = sql & " ,売上管理テーブル.入金予定日" & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 入金情報を取得します。
        ''' </summary>
        Public Function Select入金情報(ByVal 入金開始日 As Date, ByVal 入金終了日 As Date, ByVal 請求先no As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select" & System.Environment.NewLine
            sql = sql & " 入金情報テーブル.請求先no" & System.Environment.NewLine
            sql = sql & " ,請求先マスター.請求先名" & System.Environment.NewLine
            sql = sql & " ,入金情報テーブル.入金日" & System.Environment.NewLine
            sql = sql & " ,入金情報テーブル.備考" & System.Environment.NewLine
            ' Payments are summed per 請求先, date and 備考, so two payments on one day with different
            ' 備考 stay as separate rows.
            sql = sql & " ,sum(入金金額) as 入金金額" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 入金情報テーブル" & System.Environment.NewLine
            sql = sql & " left join 請求先マスター on (入金情報テーブル.請求先no = 請求先マスター.請求先no)" & System.Environment.NewLine
            sql = sql & "where 1=1" & System.Environment.NewLine
            sql = sql & String.Format(" and" & vbTab & "入金情報テーブル.入金日 >= '{0}'", 入金開始日.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            sql = sql & String.Format(" and" & vbTab & "入金情報テーブル.入金日 <= '{0}'", 入金終了日.ToString("yyyy-MM-dd")) & System.Environment.NewLine
            ' -1 means every 請求先; any other value keeps only that 請求先's payments.
            If 請求先no <> -1 Then
                sql = sql & String.Format(" and" & vbTab & "入金情報テーブル.請求先no = {0}", 請求先no) & System.Environment.NewLine
            End If
            sql = sql & "group by" & System.Environment.NewLine
            sql = sql & " 入金情報テーブル.請求先no" & System.Environment.NewLine
            sql = sql & " ,請求先マスター.請求先名" & System.Environment.NewLine
            sql = sql & " ,入金情報テーブル.入金日" & System.Environment.NewLine
            sql = sql & " ,入金情報テーブル.備考" & System.Environment.NewLine
            sql = sql & "order by" & System.Environment.NewLine
            sql = sql & " 入金情報テーブル.請求先no" & System.Environment.NewLine
            sql = sql & " ,請求先マスター.請求先名" & System.Environment.NewLine
            sql = sql & " ,入金情報テーブル.入金日" & System.Environment.NewLine
            sql = sql & " ,入金情報テーブル.備考" & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function
#End Region

#Region "納品書"
        ''' <summary>
        ''' 伝票番号を元に納品書ファイル情報を取得します。
        ''' </summary>
        Public Function Select納品書ファイル情報(ByVal 伝票番号 As Integer) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select" & System.Environment.NewLine
            sql = sql & " 売上管理テーブル.伝票番号" & System.Environment.NewLine
            sql = sql & " ,売上管理テーブル.伝票日付" & System.Environment.NewLine
            sql = sql & " ,売上管理テーブル.請求日" & System.Environment.NewLine
            sql = sql & " ,売上管理テーブル.登録状態" & System.Environment.NewLine
            sql = sql & " ,売上管理テーブル.送付状態" & System.Environment.NewLine
            sql = sql & " ,請求先マスター.請求先名" & System.Environment.NewLine
            sql = sql & " ,請求書管理テーブル.請求書番号" & System.Environment.NewLine
            sql = sql & " ,請求書管理テーブル.請求書発行日時" & System.Environment.NewLine
            sql = sql & " ,請求書管理テーブル.有効フラグ" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 売上管理テーブル" & System.Environment.NewLine
            ' The left joins keep the slip even without a 請求先 or an invoice. A slip in several
            ' invoice rows gives one row for each, with that row's 請求書発行日時 and 有効フラグ, and an
            ' unknown 伝票番号 gives no rows.
            sql = sql & " LEFT OUTER JOIN 請求先マスター ON (請求先マスター.請求先no = 売上管理テーブル.請求先no)" & System.Environment.NewLine
            sql = sql & " LEFT OUTER JOIN 請求書管理テーブル ON (請求書管理テーブル.伝票番号 = 売上管理テーブル.伝票番号)" & System.Environment.NewLine
            sql = sql & "where 1=1" & System.Environment.NewLine
            sql = sql & String.Format(" and" & vbTab & "売上管理テーブル.伝票番号 = {0}", 伝票番号) & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function
#End Region

#Region "顧客マスター・業務マスター"
        ''' <summary>
        ''' 会社名を元に顧客マスターを検索します。
        ''' </summary>
        Public Function Select顧客マスターFor会社名(ByVal 会社名 As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select" & System.Environment.NewLine
            sql = sql & " 顧客マスター.*" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 顧客マスター" & System.Environment.NewLine
            sql = sql & "where 1=1" & System.Environment.NewLine
            ' Exact, not partial, match on 会社名; all companies sharing the name come back.
            sql = sql & String.Format(" and" & vbTab & "顧客マスター.会社名 = '{0}'", EscapeSql(会社名)) & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 集計用指示書noを元に業務マスターを検索します。
        ''' </summary>
        Public Function Select業務マスターFor集計用指示書no(ByVal 集計用指示書no As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select" & System.Environment.NewLine
            sql = sql & " 業務マスター.*" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 業務マスター" & System.Environment.NewLine
            sql = sql & "where 1=1" & System.Environment.NewLine
            ' Matches on 集計用指示書no, a different column from the 指示書no used by Select業務マスターFor指示書no
            ' below.
            sql = sql & String.Format(" and" & vbTab & "業務マスター.集計用指示書no = '{0}'", EscapeSql(集計用指示書no)) & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 指示書noを元に業務マスターを検索します。
        ''' </summary>
        Public Function Select業務マスターFor指示書no(ByVal 指示書no As String) As DataRowCollection

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable

            'SQL設定
            sql = String.Empty
            sql = sql & "Select" & System.Environment.NewLine
            sql = sql & " 業務マスター.*" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 業務マスター" & System.Environment.NewLine
            sql = sql & "where 1=1" & System.Environment.NewLine
            sql = sql & String.Format(" and" & vbTab & "業務マスター.指示書no = '{0}'", EscapeSql(指示書no)) & System.Environment.NewLine

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            Return dt.Rows

        End Function

        ''' <summary>
        ''' 集計用指示書noを元に業務マスターの集計日を更新します。
        ''' </summary>
        Public Function UpDatet業務マスターFor集計日(ByVal 集計用指示書no As String, ByVal 集計日 As Date) As Boolean

            Dim result As Boolean
            Dim sql As String = String.Empty

            result = False

            Try
                sql = sql & "Update" & System.Environment.NewLine
                sql = sql & " 業務マスター" & System.Environment.NewLine
                sql = sql & "set" & System.Environment.NewLine
                ' 集計日 is written with the current culture's default date-time text, so PostgreSQL must
                ' be able to read that text.
                sql = sql & String.Format(" 集計日= '{0}'", 集計日) & System.Environment.NewLine
                ' Every 業務マスター row sharing this 集計用指示書no receives the same 集計日.
                sql = sql & String.Format("where 集計用指示書no = '{0}'", EscapeSql(集計用指示書no)) & System.Environment.NewLine

                Dim oCmd As New NpgsqlCommand(sql, _con)

                '実行 
                Dim oRet As Integer = oCmd.ExecuteNonQuery()
                '成否 
                If oRet <> -1 Then
                    result = True
                Else
                    Throw New ApplicationException("売上管理テーブル Update 失敗")
                End If

            Catch ex As Exception

                Throw ex
            End Try

            Return result

        End Function
#End Region

#Region "顧客担当者マスター"
        ''' <summary>
        ''' 顧客担当者マスターを氏名昇順で取得します。
        ''' </summary>
        Public Function Select顧客担当者マスターFor氏名昇順() As List(Of 顧客担当者マスターTableDataSetType)

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable
            Dim result As List(Of 顧客担当者マスターTableDataSetType)

            'SQL設定
            sql = String.Empty
            sql = sql & "Select" & System.Environment.NewLine
            sql = sql & " 顧客担当者マスター.*" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 顧客担当者マスター" & System.Environment.NewLine
            sql = sql & "order by" & System.Environment.NewLine
            ' 氏名 != '' is true for a non-empty name, false for '', and NULL for a NULL name, and
            ' PostgreSQL puts NULL first in DESC order. So rows with a NULL 氏名 come first, then
            ' named contacts alphabetically, then those with an empty name.
            sql = sql & " 顧客担当者マスター.氏名 != '' desc" & System.Environment.NewLine
            sql = sql & ", 顧客担当者マスター.氏名 ASC"

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            result = New List(Of 顧客担当者マスターTableDataSetType)

            ' Each row is copied into a new 顧客担当者マスターTableDataSetType. The row indexer throws if a
            ' column read below, such as 役職 or シメイ, is missing from the result.
            For Each row As DataRow In dt.Rows
                Dim item As New 顧客担当者マスターTableDataSetType
                Dim isParsed As Boolean = False
                Dim parsedId As Integer = 0

                ' TryParse writes straight into 担当者ID, which receives 0 when the text does not
                ' parse, as with a NULL id that reads as empty text.
                isParsed = Integer.TryParse(row("担当者id").ToString, item.担当者ID)
                ' 顧客ID is assigned only after a successful parse, so on failure it keeps the value
                ' the new item was created with.
                isParsed = Integer.TryParse(row("顧客id").ToString, parsedId)
                If isParsed Then
                    item.顧客ID = parsedId
                End If
                ' A NULL column comes back as DBNull.Value, not Nothing, so this test passes and
                ' ToString gives empty text. The item then holds an empty string rather than
                ' Nothing.
                If row("部署名") IsNot Nothing Then
                    item.部署名 = row("部署名").ToString
                End If
                If row("役職") IsNot Nothing Then
                    item.役職 = row("役職").ToString
                End If
                If row("氏名") IsNot Nothing Then
                    item.氏名 = row("氏名").ToString
                End If
                If row("シメイ") IsNot Nothing Then
                    item.シメイ = row("シメイ").ToString
                End If
                If row("電話番号") IsNot Nothing Then
                    item.電話番号 = row("電話番号").ToString
                End If
                If row("内線番号") IsNot Nothing Then
                    item.内線番号 = row("内線番号").ToString
                End If
                If row("fax番号") IsNot Nothing Then
                    item.FAX番号 = row("fax番号").ToString
                End If
                If row("電子メールアドレス") IsNot Nothing Then
                    item.電子メールアドレス = row("電子メールアドレス").ToString
                End If
                If row("備考") IsNot Nothing Then
                    item.備考 = row("備考").ToString
                End If
                result.Add(item)
            Next

            Return result

        End Function

        ''' <summary>
        ''' 顧客IDを元に顧客担当者マスターを氏名昇順で取得します。
        ''' </summary>
        Public Function Select顧客担当者マスターFor氏名昇順(ByVal 顧客ID As Integer) As List(Of 顧客担当者マスターTableDataSetType)

            Dim sql As String
            Dim _select As NpgsqlCommand
            Dim adapter As NpgsqlDataAdapter
            Dim dt As DataTable
            Dim result As List(Of 顧客担当者マスターTableDataSetType)

            'SQL設定
            sql = String.Empty
            sql = sql & "Select" & System.Environment.NewLine
            sql = sql & " 顧客担当者マスター.*" & System.Environment.NewLine
            sql = sql & "from" & System.Environment.NewLine
            sql = sql & " 顧客担当者マスター" & System.Environment.NewLine
            sql = sql & "where 1=1" & System.Environment.NewLine
            ' Only the customer filter differs from the parameterless overload; the ordering and
            ' the row mapping below are the same.
            sql = sql & String.Format(" and" & vbTab & "顧客担当者マスター.顧客ID = '{0}'", 顧客ID) & System.Environment.NewLine
            sql = sql & "order by" & System.Environment.NewLine
            sql = sql & " 顧客担当者マスター.氏名 != '' desc" & System.Environment.NewLine
            sql = sql & ", 顧客担当者マスター.氏名 ASC"

            'Command 生成
            _select = New NpgsqlCommand(sql, _con)
            adapter = New NpgsqlDataAdapter(_select)

            dt = New DataTable
            adapter.Fill(dt)

            result = New List(Of 顧客担当者マスターTableDataSetType)

            ' Same mapping as the parameterless overload: an unparseable 担当者id gives 0, 顧客ID is
            ' set only on a successful parse, and NULL text columns become empty strings.
            For Each row As DataRow In dt.Rows
                Dim item As New 顧客担当者マスターTableDataSetType
                Dim isParsed As Boolean = False
                Dim parsedId As Integer = 0

                isParsed = Integer.TryParse(row("担当者id").ToString, item.担当者ID)
                isParsed = Integer.TryParse(row("顧客id").ToString, parsedId)
                If isParsed Then
                    item.顧客ID = parsedId
                End If
                If row("部署名") IsNot Nothing Then
                    item.部署名 = row("部署名").ToString
                End If
                If row("役職") IsNot Nothing Then
                    item.役職 = row("役職").ToString
                End If
                If row("氏名") IsNot Nothing Then
                    item.氏名 = row("氏名").ToString
                End If
                If row("シメイ") IsNot Nothing Then
                    item.シメイ = row("シメイ").ToString
                End If
                If row("電話番号") IsNot Nothing Then
                    item.電話番号 = row("電話番号").ToString
                End If
                If row("内線番号") IsNot Nothing Then
                    item.内線番号 = row("内線番号").ToString
                End If
                If row("fax番号") IsNot Nothing Then
                    item.FAX番号 = row("fax番号").ToString
                End If
                If row("電子メールアドレス") IsNot Nothing Then
                    item.電子メールアドレス = row("電子メールアドレス").ToString
                End If
                If row("備考") IsNot Nothing Then
                    item.備考 = row("備考").ToString
                End If
                result.Add(item)
            Next

            Return result

        End Function
#End Region

    End Class

End Namespace
