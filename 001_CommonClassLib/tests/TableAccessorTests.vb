''' <summary>
''' テーブルアクセサ(Globals.Accessor の PostgreSQLDbAccessor 経由)
''' </summary>
<Collection("Settings")>
Public Class TableAccessorTests

    ''' <summary>
    ''' 再実行しても重ならない訪問ランクid
    ''' </summary>
    Private Shared Function NewId() As String
        ' "T" plus the first 12 hex digits of a new GUID gives a 13-character id, so rows left
        ' over from an aborted run do not clash.
        Return "T" & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

#Region "正常系"

    ''' <summary>
    ''' Insert、SelectByKey と getData、UpdateByKey、DeleteByKey を順に行う
    ''' </summary>
    <Fact>
    Public Sub InsertSelectUpdateDelete()
        ' Every accessor in these tests runs on the fixture's already-open connection.
        Dim table As New 訪問ランクマスターTableAccessor(Globals.Accessor.PostgreSQL)
        Dim id As String = NewId()

        ' Insert returns the count of affected rows, 1 here; the arguments are the id, the name,
        ' the last-updated time and the updater.
        Assert.Equal(1, table.Insert(New 訪問ランクマスターTableDataSetType(id, "月1回", New DateTime(2024, 4, 1, 9, 30, 0), 7)))
        Assert.True(table.SelectByKey(id))
        Dim row As 訪問ランクマスターTableDataSetType = Assert.Single(table.getData())
        Assert.Equal("月1回", row.訪問ランク名)
        ' The last-updated time and the updater are nullable, so .Value reads the stored values.
        Assert.Equal(New DateTime(2024, 4, 1, 9, 30, 0), row.最終更新日時.Value)
        Assert.Equal(7, row.最終更新者.Value)

        Dim updates As New List(Of FieldValueType) From {New FieldValueType(訪問ランクマスターTableFieldsType.訪問ランク名, "週1回")}
        ' The update list holds only the name field, and UpdateByKey reports one row changed.
        Assert.Equal(1, table.UpdateByKey(id, updates))
        Assert.True(table.SelectByKey(id))
        Assert.Equal("週1回", table.getData(0).訪問ランク名)

        ' After the delete, SelectByKey still returns True with no rows, so True means the query
        ' ran, not that a row matched.
        Assert.Equal(1, table.DeleteByKey(id))
        Assert.True(table.SelectByKey(id))
        Assert.Empty(table.getData())
    End Sub

    ''' <summary>
    ''' SelectAll はキー指定なし(Nothing)で全行を取得する
    ''' </summary>
    <Fact>
    Public Sub SelectAll_WithoutKeys_ReturnsEveryRow()
        Dim table As New 訪問ランクマスターTableAccessor(Globals.Accessor.PostgreSQL)
        Dim ids As String() = {NewId(), NewId()}
        For Each id As String In ids
            ' Nothing leaves the last-updated time and the updater null.
            table.Insert(New 訪問ランクマスターTableDataSetType(id, "全件", Nothing, Nothing))
        Next
        Try
            ' The table may hold other rows, so Subset only requires the two new ids to appear
            ' among those selected.
            Assert.True(table.SelectAll())
            Dim selected As New List(Of String)
            For Each row As 訪問ランクマスターTableDataSetType In table.getData()
                selected.Add(row.訪問ランクID)
            Next
            Assert.Subset(New HashSet(Of String)(selected), New HashSet(Of String)(ids))
        Finally
            ' The cleanup runs even when an assertion fails, so the rows do not linger.
            For Each id As String In ids
                table.DeleteByKey(id)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' 2つのアクセサはそれぞれが取得した行を getData で返す
    ''' </summary>
    <Fact>
    Public Sub TwoAccessors_KeepTheirOwnRows()
        Dim first As New 訪問ランクマスターTableAccessor(Globals.Accessor.PostgreSQL)
        Dim second As New 訪問ランクマスターTableAccessor(Globals.Accessor.PostgreSQL)
        Dim ids As String() = {NewId(), NewId()}
        first.Insert(New 訪問ランクマスターTableDataSetType(ids(0), "一つ目", Nothing, Nothing))
        first.Insert(New 訪問ランクマスターTableDataSetType(ids(1), "二つ目", Nothing, Nothing))
        Try
            Assert.True(first.SelectByKey(ids(0)))
            ' Both accessors share one connection, yet the second select must not overwrite the
            ' rows the first accessor holds.
            Assert.True(second.SelectByKey(ids(1)))
            Assert.Equal("一つ目", Assert.Single(first.getData()).訪問ランク名)
            Assert.Equal("二つ目", Assert.Single(second.getData()).訪問ランク名)
        Finally
            ' Rows belong to the table, not to the accessor that inserted them, so deleting
            ' through first removes both.
            first.DeleteByKey(ids(0))
            first.DeleteByKey(ids(1))
        End Try
    End Sub

    ''' <summary>
    ''' 位置指定のマーカー(?)では、値を持たない IN・IS NULL の条件の後の条件も自分の値で検索・更新・削除する。
    ''' 名前付きのマーカー(:)では、更新・削除の IS NULL・IS NOT NULL が NULL の行だけを対象にする
    ''' </summary>
    <Fact>
    Public Sub KeysWithoutMarker_InSelectUpdateDelete()
        ' The two accessors differ only in the placeholder form handed to the base class:
        ' positional "?" or named ":".
        Dim positional As New MarkerTableAccessor("?")
        Dim named As New MarkerTableAccessor(":")
        Dim id As String = NewId()
        ' A null last-updated time lets IS NULL match this row, and the updater 5 is matched by
        ' userKey.
        positional.Insert(New 訪問ランクマスターTableDataSetType(id, "条件", Nothing, 5))
        ' The IN value is literal SQL text with its quotes included ('T…'), so this condition
        ' binds no parameter.
        Dim inKey As New KeyParamType(訪問ランクマスターTableFieldsType.訪問ランクID, KeyParamType.ConditionPatterns._IN, "'" & id & "'")
        Dim dateIsNull As New KeyParamType(訪問ランクマスターTableFieldsType.最終更新日時, KeyParamType.ConditionPatterns._ISNULL, Nothing)
        Dim idKey As New KeyParamType(訪問ランクマスターTableFieldsType.訪問ランクID, KeyParamType.ConditionPatterns._EQUAL, id)
        Dim userKey As New KeyParamType(訪問ランクマスターTableFieldsType.最終更新者, KeyParamType.ConditionPatterns._EQUAL, 5)
        Try
            ' IN and IS NULL come first and carry no value, so the positional marker for userKey
            ' must still receive 5.
            Assert.True(positional.SelectBy({inKey, dateIsNull, userKey}))
            Assert.Equal(id, Assert.Single(positional.getData()).訪問ランクID)
            Dim rename As New List(Of FieldValueType) From {New FieldValueType(訪問ランクマスターTableFieldsType.訪問ランク名, "変更")}
            Assert.Equal(1, positional.UpdateBy({inKey, userKey}, rename))
            ' The row's last-updated time is null, so IS NULL selects it and one row changes.
            Assert.Equal(1, named.UpdateBy({idKey, dateIsNull}, rename))
            ' IS NOT NULL matches nothing here, so zero rows change.
            Assert.Equal(0, named.UpdateBy({idKey, New KeyParamType(訪問ランクマスターTableFieldsType.最終更新日時, KeyParamType.ConditionPatterns._ISNOTNULL, Nothing)}, rename))
            ' The updater is 5, not null, so nothing is deleted and the row stays for the next
            ' step.
            Assert.Equal(0, named.DeleteBy({idKey, New KeyParamType(訪問ランクマスターTableFieldsType.最終更新者, KeyParamType.ConditionPatterns._ISNULL, Nothing)}))
            Assert.Equal(1, positional.DeleteBy({inKey, userKey}))
        Finally
            ' If the step above succeeded this deletes nothing; it only clears the row when an
            ' assertion failed earlier.
            named.DeleteBy({idKey})
        End Try
    End Sub

#End Region

#Region "異常系"

    ''' <summary>
    ''' 接続できないDBでの取得は例外を出さず False を返す
    ''' </summary>
    <Fact>
    Public Sub Select_WhenDbUnreachable_ReturnsFalse()
        Dim unreachable As Initialize.InitializingInfo.PostgresDBType = Globals.InitParam.Postgres
        ' Port 1 is set so that the connection attempt fails.
        unreachable.Port = 1
        ' This accessor has its own PostgreSQLDbAccessor, which the fixture never connected.
        Dim table As New 訪問ランクマスターTableAccessor(New Accessor.Db.PostgreSQLDbAccessor(unreachable))
        ' The failed query must come back as False instead of an exception.
        Assert.False(table.SelectByKey(NewId()))
    End Sub

#End Region

End Class

''' <summary>
''' 訪問ランクマスターを、指定した形のマーカーと任意の条件で操作するアクセサ
''' </summary>
Friend Class MarkerTableAccessor
    Inherits Accessor.Db.DbTableAccessor(Of 訪問ランクマスターTableDataSetType)

    ''' <summary>
    ''' An empty concrete subclass of DataSetControler, because the base constructor needs a row
    ''' holder instance.
    ''' </summary>
    Private Class Rows
        Inherits Accessor.Db.DataSetControler(Of 訪問ランクマスターTableDataSetType)
    End Class

    Public Sub New(ByVal placeHolder As String)
        ' The fixture's connection, the table name and the placeholder form all go to the base
        ' accessor.
        MyBase.New(Globals.Accessor.PostgreSQL, New Rows(), "訪問ランクマスター", placeHolder)
    End Sub

    Protected Overrides Function SetOrderForSelectAll() As List(Of OrderParamType)
        ' No ordering is given, so SelectAll through this accessor adds none.
        Return Nothing
    End Function

    Public Function getData() As List(Of 訪問ランクマスターTableDataSetType)
        ' _getData is exposed so the tests can read the rows from the last select.
        Return _getData()
    End Function

    Public Function SelectBy(ByVal keys As KeyParamType()) As Boolean
        ' The array is copied into a List because the base Select, Update and Delete take List(Of
        ' KeyParamType); the same holds for UpdateBy and DeleteBy.
        Return [Select](New List(Of KeyParamType)(keys))
    End Function

    Public Function UpdateBy(ByVal keys As KeyParamType(), ByVal fields As List(Of FieldValueType)) As Integer
        Return Update(New List(Of KeyParamType)(keys), fields)
    End Function

    Public Function DeleteBy(ByVal keys As KeyParamType()) As Integer
        Return Delete(New List(Of KeyParamType)(keys))
    End Function

End Class
