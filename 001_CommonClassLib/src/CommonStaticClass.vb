''' <summary>
''' Holds a shared, writable relative folder path used for work-instruction output.
''' </summary>
Public Class CommonStaticClass

    Public Shared LOCAL_DIRECTORY_WORKOUT_PATH As String = "\OutPutDir\作業指示書" '!< 現在の「作業指示書」の出力用先パスだよ

End Class
