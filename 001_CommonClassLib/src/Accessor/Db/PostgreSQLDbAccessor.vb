Imports CommonClassLib.Types.Db
Imports Npgsql

Namespace Accessor.Db

    ''' <summary>
    ''' PostgreSQL(Npgsql)用のDBアクセサ
    ''' </summary>
    Public Class PostgreSQLDbAccessor
        Implements IDbAccessor

#Region "メンバー定義"

        ''' <summary>
        ''' DB接続
        ''' </summary>
        Private connection As NpgsqlConnection

#End Region

#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="postgres">データベース接続関連情報</param>
        Public Sub New(ByVal postgres As CommonClassLib.Initialize.InitializingInfo.PostgresDBType)
            ' The connection string comes from the settings, and the connection is only created
            ' here, not opened. Connect has to run before any Select, Excute or transaction Begin.
            Dim builder As New NpgsqlConnectionStringBuilder
            builder.Host = postgres.IpAddress
            builder.Port = postgres.Port
            builder.Database = postgres.DbName
            builder.Username = postgres.UserName
            builder.Password = postgres.Password
            ' This one connection is shared by every command and every transaction control this
            ' accessor creates.
            connection = New NpgsqlConnection(builder.ConnectionString)
        End Sub

#End Region

#Region "接続"

        Public Sub Connect() Implements IDbAccessor.Connect
            connection.Open()
        End Sub

        Public Sub Disconnect() Implements IDbAccessor.Disconnect
            connection.Close()
        End Sub

        ''' <summary>
        ''' Each call returns a new control object over the same connection. Begin must come before
        ''' Commit or Rollback, because until then tran is Nothing.
        ''' </summary>
        Public Function Transaction() As IDbTransactionControl Implements IDbAccessor.Transaction
            Return New PostgreSQLDbTransactionControl(connection)
        End Function

        ''' <summary>
        ''' Shadows the inherited GetType to satisfy the interface member, and still returns the
        ''' runtime type.
        ''' </summary>
        Public Shadows Function [GetType]() As Type Implements IDbAccessor.GetType
            Return MyBase.GetType()
        End Function

#End Region

#Region "SQL実行"

        Public Function SelectBySql(ByVal sql As String) As DataRowCollection Implements IDbAccessor.SelectBySql
            ' Passing Nothing sends the SQL text exactly as written, so no ? marker is rewritten
            ' and no parameter is bound.
            Return SelectBySql(sql, Nothing)
        End Function

        Public Function SelectBySql(ByVal sql As String, ByVal parameters As List(Of FieldValueType)) As DataRowCollection Implements IDbAccessor.SelectBySql
            Dim dt As New DataTable
            Using adapter As New NpgsqlDataAdapter(CreateCommand(sql, parameters))
                adapter.Fill(dt)
            End Using
            ' The rows belong to a DataTable local to this call. Each call returns a new set,
            ' which is unaffected by later queries.
            Return dt.Rows
        End Function

        Public Function ExcuteSql(ByVal sql As String) As Integer Implements IDbAccessor.ExcuteSql
            Return ExcuteSql(sql, Nothing)
        End Function

        Public Function ExcuteSql(ByVal sql As String, ByVal parameters As List(Of FieldValueType)) As Integer Implements IDbAccessor.ExcuteSql
            Using command As NpgsqlCommand = CreateCommand(sql, parameters)
                ' Returns the count of rows affected by the statement.
                Return command.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' パラメータをリストの位置でマーカー(:parameterN、または位置指定の ?)に設定したコマンドを生成します。
        ''' </summary>
        Private Function CreateCommand(ByVal sql As String, ByVal parameters As List(Of FieldValueType)) As NpgsqlCommand
            Dim command As New NpgsqlCommand(sql, connection)
            If Not parameters Is Nothing Then
                '位置指定の ? は先頭から順に :parameterN へ置き換える
                Dim marker As Integer = -1
                ' Every ? in the text is rewritten in order, wherever it appears. For example, "a
                ' = ? AND b = ?" becomes "a = :parameter0 AND b = :parameter1". SQL already
                ' written with :parameterN contains no ? and is left unchanged.
                command.CommandText = System.Text.RegularExpressions.Regex.Replace(sql, "\?", Function(m)
                                                                                                    marker += 1
                                                                                                    Return ":parameter" & marker
                                                                                                End Function)
                ' Binding is by position: list item N fills :parameterN. The list order must
                ' therefore match the marker order, and the two counts must agree.
                For index As Integer = 0 To parameters.Count - 1
                    ' A value of Nothing is sent as DBNull, so the statement receives SQL NULL.
                    command.Parameters.AddWithValue("parameter" & index, If(parameters(index).value, DBNull.Value))
                Next
            End If
            Return command
        End Function

#End Region

    End Class

    ''' <summary>
    ''' PostgreSQL用のトランザクション制御
    ''' </summary>
    Public Class PostgreSQLDbTransactionControl
        Implements IDbTransactionControl

        Private connection As NpgsqlConnection
        Private tran As NpgsqlTransaction = Nothing

        Public Sub New(ByVal connection As NpgsqlConnection)
            Me.connection = connection
        End Sub

        Public Sub Begin() Implements IDbTransactionControl.Begin
            ' Storing the transaction is what makes HaveBegun return True until Commit or
            ' Rollback.
            tran = connection.BeginTransaction()
        End Sub

        Public Sub Begin(ByVal level As IsolationLevel) Implements IDbTransactionControl.Begin
            tran = connection.BeginTransaction(level)
        End Sub

        Public Sub Commit() Implements IDbTransactionControl.Commit
            tran.Commit()
            ' Clearing tran makes HaveBegun False again, so a new Begin is needed before the next
            ' Commit.
            tran = Nothing
        End Sub

        Public Sub Rollback() Implements IDbTransactionControl.Rollback
            tran.Rollback()
            ' As with Commit, clearing tran ends this control's transaction, and a second Rollback
            ' without Begin would fail.
            tran = Nothing
        End Sub

        Public Function HaveBegun() As Boolean Implements IDbTransactionControl.HaveBegun
            Return Not tran Is Nothing
        End Function

    End Class

End Namespace
