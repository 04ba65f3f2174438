''' <summary>
''' DBAccess のクエリ
''' </summary>
<Collection("Settings")>
Public Class DbAccessTests

    ''' <summary>
    ''' テストが登録した区分マスターの行を Select区分マスターFor区分id が区分コードをキーとして返す
    ''' </summary>
    <Fact>
    Public Sub Select区分マスターFor区分id_ReturnsInsertedRows()
        ' pg runs setup and cleanup SQL directly, while db is the object under test.
        Dim pg As Accessor.Db.PostgreSQLDbAccessor = Globals.Accessor.PostgreSQL
        Dim db As New Db.DBAccess(Globals.InitParam)
        db.Connect()
        ' Leftover rows with key 9001 from an earlier run are removed first so the insert does not
        ' collide with them.
        pg.ExcuteSql("DELETE FROM 区分マスター WHERE 区分id = 9001")
        pg.ExcuteSql("INSERT INTO 区分マスター (区分id, 区分コード, 名称) VALUES (9001, 1, '税込'), (9001, 2, '税抜')")
        Try
            Dim rows As DataRowCollection = db.Select区分マスターFor区分id(9001)
            Assert.Equal(2, rows.Count)
            ' Find looks up the returned table's primary key. The check therefore passes only if
            ' the result is keyed on 区分コード, where code 2 was inserted as 税抜.
            Assert.Equal("税抜", rows.Find(2)("名称"))
        Finally
            pg.ExcuteSql("DELETE FROM 区分マスター WHERE 区分id = 9001")
            db.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Delete顧客マスター と Delete請求先マスター は該当する行を削除する
    ''' </summary>
    <Fact>
    Public Sub Delete顧客マスターAnd請求先マスター_DeleteTheRows()
        Dim pg As Accessor.Db.PostgreSQLDbAccessor = Globals.Accessor.PostgreSQL
        Dim db As New Db.DBAccess(Globals.InitParam)
        db.Connect()
        pg.ExcuteSql("DELETE FROM 顧客マスター WHERE 顧客id = 9001")
        pg.ExcuteSql("DELETE FROM 請求先マスター WHERE 請求先no = 9001")
        pg.ExcuteSql("INSERT INTO 顧客マスター (顧客id, 得意先コード) VALUES (9001, 'D9001')")
        pg.ExcuteSql("INSERT INTO 請求先マスター (請求先no) VALUES (9001)")
        Try
            ' The customer delete takes both the id and the 得意先コード inserted above.
            Assert.True(db.Delete顧客マスター(9001, "D9001"))
            Assert.True(db.Delete請求先マスター(9001))
            ' The UNION ALL yields one row per remaining match, so a count of 0 means both deletes
            ' removed their row.
            Assert.Equal(0, pg.SelectBySql("SELECT 1 FROM 顧客マスター WHERE 顧客id = 9001 UNION ALL SELECT 1 FROM 請求先マスター WHERE 請求先no = 9001").Count)
        Finally
            ' Leftover rows from a failed run are removed by the deletes at the start of the next
            ' run.
            db.Disconnect()
        End Try
    End Sub

End Class
