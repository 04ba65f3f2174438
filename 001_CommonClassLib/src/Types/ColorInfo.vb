' Parses a comma-separated "red,green,blue" string into three integer channels.
Namespace Types
''' <summary>色情報クラス</summary>
Public Class ColorInfo
#Region "Constant"
    Private Const COMMA As Char = ","c
#End Region

#Region "Public Field"
    Public Red As Integer
    Public Green As Integer
    Public Blue As Integer
#End Region

#Region "Private Field"

#End Region

    ''' <summary>コンストラクタ</summary>
    ''' <param name="RGB">RGB文字列</param>
    Public Sub New(RGB As String)
        If Not String.IsNullOrEmpty(RGB) Then
            Dim colors As String() = RGB.Split(COMMA)
            ' Null, empty or any count other than three parts leaves every channel at 0.
            If colors.Length = 3 Then
                ' CByte throws for parts that are not numeric or lie outside 0–255, so such input
                ' fails construction.
                Me.Red = CByte(colors(0))
                Me.Green = CByte(colors(1))
                Me.Blue = CByte(colors(2))
            End If
        End If
    End Sub

End Class
End Namespace
