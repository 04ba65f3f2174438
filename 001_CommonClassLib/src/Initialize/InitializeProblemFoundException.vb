' Defines the exception for invalid settings-file content and a factory that composes its message.
' Callers choose one of three overloads according to the extra detail they have: none, a file
' path, or a min/max range. Each overload forwards to the full protected overload and passes
' Nothing or zeros for the rest. That overload builds a header line, then the section and key,
' then a suffix chosen by kind. It returns the exception for the caller to throw rather than
' throwing it itself.
Imports System.Text
Namespace Initialize
Friend Class InitializeProblemFoundException : Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

Friend Class InitializeProblemFoundExceptionFactory

    ''' <summary>
    ''' Each kind selects one message suffix in CreateInstance; only IsOver uses the minimum and
    ''' maximum values.
    ''' </summary>
    Protected Friend Enum ProblemKinds
        NotFound                                                    '!< 見つかりません
        NotValue                                                    '!< 未指定となっています
        NotNumeric                                                  '!< 数値ではありません
        NotRight                                                    '!< 不正な値となっています
        IsOver                                                      '!< 範囲にありません
        NotFoundPath                                                '!< パスが見つかりません
        NotFoundPathOrFile                                          '!< パス、またはファイルが見つかりません
    End Enum

    Protected Friend Shared Function CreateInstance(ByVal aSectionName As String _
            , ByVal aKeyName As String, ByVal aProblemKind As ProblemKinds) As InitializeProblemFoundException
        Return CreateInstance(aSectionName, aKeyName, aProblemKind, Nothing, 0, 0)
    End Function

    Protected Friend Shared Function CreateInstance(ByVal aSectionName As String _
            , ByVal aKeyName As String, ByVal aProblemKind As ProblemKinds, ByVal aFilePathName As String) As InitializeProblemFoundException
        Return CreateInstance(aSectionName, aKeyName, aProblemKind, aFilePathName, 0, 0)
    End Function

    Protected Friend Shared Function CreateInstance(ByVal aSectionName As String _
            , ByVal aKeyName As String, ByVal aProblemKind As ProblemKinds, ByVal aMinValue As Integer _
            , ByVal aMaxValue As Integer) As InitializeProblemFoundException
        Return CreateInstance(aSectionName, aKeyName, aProblemKind, Nothing, aMinValue, aMaxValue)
    End Function

    ''' <summary>
    ''' Protected rather than Protected Friend, so code outside the factory reaches it only through
    ''' the three overloads above.
    ''' </summary>
    Protected Shared Function CreateInstance(ByVal aSectionName As String _
            , ByVal aKeyName As String, ByVal aProblemKind As ProblemKinds _
            , ByVal aFilePathName As String, ByVal aMinValue As Integer _
            , ByVal aMaxValue As Integer) As InitializeProblemFoundException
        Dim msg As New StringBuilder
        msg.Append("初期化ファイルの内容に問題があります。" + vbNewLine)
        msg.AppendFormat("セクション[{0}]の{1}", aSectionName, aKeyName)
        Select Case aProblemKind
            Case ProblemKinds.NotFound
                msg.Append("が見つかりません。")
            Case ProblemKinds.NotValue
                msg.Append("が未指定となっています。")
            Case ProblemKinds.NotNumeric
                msg.Append("が数値ではありません。")
            Case ProblemKinds.NotRight
                msg.Append("が不正な値となっています。")
            Case ProblemKinds.IsOver
                ' Example: section Postgres, key Port, range 0 and 65535 gives the key name
                ' followed by "が(0～65535)の範囲にありません。".
                msg.AppendFormat("が({0}～{1})の範囲にありません。", aMinValue, aMaxValue)
            Case ProblemKinds.NotFoundPath
                msg.Append("に指定されたパスが見つかりません。")
            Case ProblemKinds.NotFoundPathOrFile
                msg.Append("に指定されたパス、またはファイルが見つかりません。")
            Case Else
                ' Reached only for an integer cast to ProblemKinds that matches none of the seven
                ' defined members.
                Throw New ArgumentException
        End Select
        ' The message always has two lines: the fixed header, then the section/key sentence with
        ' its suffix.
        Return New InitializeProblemFoundException(msg.ToString)
    End Function

End Class
End Namespace
