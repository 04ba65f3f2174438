''' <summary>
''' L2 テーブルアクセサ(Globals.Accessor の PostgreSQLDbAccessor 経由)
''' </summary>
<Collection("Settings")>
Public Class TableAccessorTests

    ''' <summary>
    ''' 再実行しても重ならない訪問ランクid
    ''' </summary>
    Private Shared Function NewId() As String
        Return "T" & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

#Region "正常系"

    ''' <summary>
    ''' Insert、SelectByKey と getData、UpdateByKey、DeleteByKey を順に行う
    ''' </summary>
    <Fact>
    Public Sub InsertSelectUpdateDelete()
        Dim table As New 訪問ランクマスターTableAccessor(Globals.Accessor.PostgreSQL)
        Dim id As String = NewId()

        Assert.Equal(1, table.Insert(New 訪問ランクマスターTableDataSetType(id, "月1回", New DateTime(2024, 4, 1, 9, 30, 0), 7)))
        Assert.True(table.SelectByKey(id))
        Dim row As 訪問ランクマスターTableDataSetType = Assert.Single(table.getData())
        Assert.Equal("月1回", row.訪問ランク名)
        Assert.Equal(New DateTime(2024, 4, 1, 9, 30, 0), row.最終更新日時.Value)
        Assert.Equal(7, row.最終更新者.Value)

        Dim updates As New List(Of FieldValueType) From {New FieldValueType(訪問ランクマスターTableFieldsType.訪問ランク名, "週1回")}
        Assert.Equal(1, table.UpdateByKey(id, updates))
        Assert.True(table.SelectByKey(id))
        Assert.Equal("週1回", table.getData(0).訪問ランク名)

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
            table.Insert(New 訪問ランクマスターTableDataSetType(id, "全件", Nothing, Nothing))
        Next
        Try
            Assert.True(table.SelectAll())
            Dim selected As New List(Of String)
            For Each row As 訪問ランクマスターTableDataSetType In table.getData()
                selected.Add(row.訪問ランクID)
            Next
            Assert.Subset(New HashSet(Of String)(selected), New HashSet(Of String)(ids))
        Finally
            For Each id As String In ids
                table.DeleteByKey(id)
            Next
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
        unreachable.Port = 1
        Dim table As New 訪問ランクマスターTableAccessor(New Accessor.Db.PostgreSQLDbAccessor(unreachable))
        Assert.False(table.SelectByKey(NewId()))
    End Sub

#End Region

End Class
