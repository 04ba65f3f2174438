Option Explicit On
Option Strict On
Option Infer Off

Imports System.Text

Namespace Accessor.Log
    '/// <summary>
    '/// アクセサーログクラス
    '/// </summary>
    '/// <remarks></remarks>
    Public Class LogAccessor

#Region "変数定義"
        Protected myFilePath As String = Nothing
        Protected myMaxFileSize As Integer = 0
        Protected myMaxFileNo As Integer = 0
        Protected myLastFileNo As Integer = 0
#End Region

#Region "Enum"
        '/// <summary>
        '/// ログ出力区分
        '/// </summary>
        '/// <remarks></remarks>
        Protected Friend Enum LogType
            ForDataGet = 0
            ForDataInput = 1
            ForDataDelete = 2
        End Enum
#End Region

#Region "インスタンス生成の抑制"
        '/// <summary>
        '/// コンストラクタ
        '/// </summary>
        '/// <remarks></remarks>
        Protected Friend Sub New(ByVal aPath As String, ByVal aSize As Integer, ByVal aFileNo As Integer)
            MyBase.New
            myFilePath = aPath
            myMaxFileSize = aSize
            myMaxFileNo = aFileNo
            'ログファイルの場所をチェックする
            Dim arrFiles() As String = IO.Directory.GetFiles(myFilePath, "*.log")
            ' A new Date is the minimum value, so the first numbered .log file found always replaces it.
            Dim LatestAccessTime As New Date
            Dim fileNo As Integer
            For Each aFileFulePath As String In arrFiles
                ' The most recently accessed numbered .log file becomes the current file, for
                ' example 3.log gives 3. Files whose base name is not a number are passed over.
                ' With no numbered .log files the number stays 0.
                If (Integer.TryParse(IO.Path.GetFileNameWithoutExtension(aFileFulePath), fileNo) AndAlso LatestAccessTime < IO.Directory.GetLastAccessTime(aFileFulePath)) Then
                    LatestAccessTime = IO.Directory.GetLastAccessTime(aFileFulePath)
                    myLastFileNo = fileNo
                End If
            Next
        End Sub
#End Region

#Region "インスタンス"
        '/// <summary>
        '/// ファイル書き込み
        '/// </summary>
        '/// <param name="aMessage"></param>
        '/// <remarks></remarks>
        Public Overridable Sub Write(ByVal aMessage As String)
            ' Every failure, including I/O errors, is swallowed, so a logging problem never
            ' reaches the caller.
            Try
                ' The file name is the path followed directly by the number, so myFilePath must
                ' end with a directory separator for the file to land inside that directory.
                Dim myLogFile As String = String.Format("{0}{1}.log", myFilePath, CStr(myLastFileNo))
                Dim myLogFileInfo As New IO.FileInfo(myLogFile)
                aMessage = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss : ") & aMessage & ControlChars.NewLine
                ' If the current file is missing, for example 0.log when none existed, the message
                ' goes into 1.log, overwriting it, and numbering restarts at 1.
                If (myLogFileInfo.Exists = False) Then
                    IO.File.WriteAllText(myFilePath & "1.log", aMessage)
                    myLastFileNo = 1
                Else
                    ' The size check counts the message in UTF-8 bytes, as it is written. For
                    ' example, with a limit of 1000, a file of 990 bytes and a 20-byte message,
                    ' 1010 exceeds the limit and the message moves to the next file.
                    If (myMaxFileSize < (System.Text.Encoding.UTF8.GetByteCount(aMessage) + myLogFileInfo.Length)) Then
                        ' File numbers cycle from 1 to myMaxFileNo. After the last file they wrap
                        ' to 1, and WriteAllText discards that file's old contents.
                        If (myMaxFileNo > myLastFileNo) Then
                            myLastFileNo = myLastFileNo + 1
                        Else
                            myLastFileNo = 1
                        End If
                        IO.File.WriteAllText(myFilePath & myLastFileNo.ToString & ".log", aMessage)
                    Else
                        IO.File.AppendAllText(myFilePath & myLastFileNo.ToString & ".log", aMessage)
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Overridable Sub Write(ByVal aException As Exception)
            Dim strClassFullName As String
            Dim strMethodName As String
            Dim strExceptionName As String
            Dim strExceptionMessage As String

            Try
                With aException
                    ' TargetSite is Nothing for an exception that was never thrown. This line then
                    ' fails and nothing is logged.
                    strClassFullName = .TargetSite.DeclaringType.FullName
                    strMethodName = .TargetSite.Name
                    strExceptionName = .GetType().FullName
                    strExceptionMessage = .Message
                End With

                Dim sb As New System.Text.StringBuilder()
                With sb
                    .AppendFormat("Application Error. [{0}.{1}]{2}", strClassFullName, strMethodName, ControlChars.NewLine)
                    .AppendFormat("{0}Name        : {1}{2}", Space(41), strExceptionName, ControlChars.NewLine)
                    ' Line breaks are removed so the description stays on one line of the entry.
                    .AppendFormat("{0}Description : {1}", Space(41), strExceptionMessage.Replace(ControlChars.NewLine, String.Empty))
                End With

                ' This goes through the overridable string Write, so a subclass override also
                ' receives exception entries.
                Call Write(sb.ToString())

            Catch ex As Exception
                'ログ書き込み中にエラーが発生した場合、無視する。
            End Try
        End Sub

#End Region
    End Class
End Namespace
