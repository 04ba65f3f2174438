''' <summary>
''' Process-wide shared state: the data accessor, the parsed settings and the settings file name.
''' Dispose sets all three to Nothing, so the file name must be assigned again before reuse.
''' </summary>
Public Class Globals
    Public Shared Accessor As CommonClassLib.Accessor.Accessor = Nothing
    Public Shared InitParam As CommonClassLib.Initialize.InitializingInfo = Nothing             '!< アプリケーション設定情報
    Public Shared InitFileName As String = "app_setting.ini"                                    '!< 設定ファイル名

    Public Shared Sub Dispose()
        Accessor = Nothing
        InitParam = Nothing
        InitFileName = Nothing
    End Sub
End Class
