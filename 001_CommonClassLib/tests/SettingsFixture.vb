''' <summary>
''' テスト用の設定ファイルを一時フォルダに作成し、プログラムと同じ手順で
''' Globals.InitParam と Globals.Accessor を用意して DB に接続します。
''' </summary>
Public Class SettingsFixture : Implements IDisposable

#Region "メンバー定義"

    ''' <summary>
    ''' 設定ファイルとログフォルダを置く一時フォルダ
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "CommonClassLibTests_" & Guid.NewGuid().ToString("N"))

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        ' The folder must exist before WriteIni writes into it, and it is also the log folder in
        ' the ini.
        Directory.CreateDirectory(Folder)
        ' The settings are installed globally before Read, in the same order the program uses.
        Globals.InitParam = New Initialize.InitializingInfo(WriteIni("app_setting.ini", 10))
        Globals.InitParam.Read()
        ' The Accessor is built from the settings just read, so Read must come first.
        Globals.Accessor = New Accessor.Accessor(Globals.InitParam)
        ' One connection is opened for the whole collection, and each table accessor in the tests
        ' reuses it until Dispose.
        Globals.Accessor.PostgreSQL.Connect()
    End Sub

#End Region

#Region "設定ファイル"

    ''' <summary>
    ''' ローカルのテスト用DB(127.0.0.1 / paymaster)を指す設定ファイルを書きます。
    ''' </summary>
    ''' <param name="fileName">ファイル名</param>
    ''' <param name="logFileNumber">[log]LogFileNumber の値</param>
    ''' <returns>設定ファイルのパス</returns>
    Public Function WriteIni(ByVal fileName As String, ByVal logFileNumber As Integer) As String
        ' Every ini file lands in Folder, so the recursive delete in Dispose removes it.
        Dim iniPath As String = Path.Combine(Folder, fileName)
        ' Each call writes the same sections and keys, and only LogFileNumber varies; LogFilePath
        ' is Folder with no trailing separator.
        File.WriteAllLines(iniPath, {
            "[Postgres]", "IpAddress=127.0.0.1", "Port=5432", "DataBaseName=paymaster", "UserName=paymaster", "Password=paymaster",
            "[log]", "LogFilePath=" & Folder, "LogFileSize=1048576", "LogFileNumber=" & logFileNumber,
            "[nas]", "WorkIndicationPath=work", "GeneralAffairsPath=general", "BillPath=bill", "ManagerFormatPath=manager", "ExcelPassWord=excel",
            "[web]", "BaseURL=http://localhost/", "LoginViewURL=login", "MenuViewURL=menu", "QuotationListURL=quotation", "DummyURL=dummy",
            "[mode]", "AppMode=TEST"})
        Return iniPath
    End Function

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The connection is closed first, then the recursive Directory.Delete removes the ini
        ' files together with anything else written under Folder.
        Globals.Accessor.PostgreSQL.Disconnect()
        Directory.Delete(Folder, True)
    End Sub

End Class

''' <summary>
''' Globals を共有するテストを順に実行するためのコレクション
''' </summary>
<CollectionDefinition("Settings")>
Public Class SettingsCollection : Implements ICollectionFixture(Of SettingsFixture)
End Class
