''' <summary>
''' 設定ファイルの読み込み
''' </summary>
<Collection("Settings")>
Public Class InitializingInfoTests

    ''' <summary>
    ''' The Settings collection shares one fixture, which supplies the temp folder and WriteIni for
    ''' the ini files.
    ''' </summary>
    Private ReadOnly fixture As SettingsFixture

    Public Sub New(ByVal fixture As SettingsFixture)
        Me.fixture = fixture
    End Sub

    ''' <summary>
    ''' テストが書いた設定ファイルを読み、範囲外の数値はセクションとキーを示して拒否する
    ''' </summary>
    <Fact>
    Public Sub Read_LoadsValues_AndRejectsNumberOutOfRange()
        ' This test replaces Globals.InitParam, so the fixture's value is saved here and put back
        ' in Finally for the other tests in the collection.
        Dim saved As Initialize.InitializingInfo = Globals.InitParam
        Try
            Dim info As New Initialize.InitializingInfo(fixture.WriteIni("read.ini", 10))
            ' Each instance becomes Globals.InitParam before its Read call, the same order
            ' SettingsFixture uses.
            Globals.InitParam = info
            info.Read()
            Assert.Equal("127.0.0.1", info.Postgres.IpAddress)
            Assert.Equal(5432, info.Postgres.Port)
            Assert.Equal("paymaster", info.Postgres.DbName)
            ' The expected path ends with a backslash, though WriteIni wrote LogFilePath without
            ' one.
            Assert.Equal(fixture.Folder & "\", info.Log.FilePath)
            Assert.Equal(10, info.Log.FileNumber)
            Assert.Equal("excel", info.NAS.ExcelPassWord)
            Assert.Equal("TEST", info.Mode.AppMode)

            ' 1000 lies above the top of the range 2–999 quoted in the message below.
            Dim bad As New Initialize.InitializingInfo(fixture.WriteIni("bad.ini", 1000))
            Globals.InitParam = bad
            ' ThrowsAny accepts any exception type, so only the end of the message is checked.
            Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() bad.Read())
            Assert.EndsWith("セクション[log]のLogFileNumberが(2～999)の範囲にありません。", ex.Message)
        Finally
            Globals.InitParam = saved
        End Try
    End Sub

End Class
