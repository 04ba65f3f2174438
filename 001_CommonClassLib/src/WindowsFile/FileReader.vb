' Reads text lines from an existing file in Shift_JIS. BeginRead opens the file read-only,
' ReadLine returns one line per call, and EndRead closes the reader and then the stream. Dispose
' calls EndRead only while the file is still open, so a reader that was never opened, or was
' already closed, is left untouched.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Text

Namespace WindowsFile
Public Class FileReader : Implements IDisposable
  Private MyFileStream As FileStream = Nothing
  Private MyStreamReader As StreamReader = Nothing

  Private _ReadFile As FileControl = Nothing

  ''' <summary>
  ''' 読み込むファイル
  ''' </summary>
  ''' <value></value>
  ''' <returns>読み込むファイル</returns>
  ''' <remarks></remarks>
  Public ReadOnly Property ReadFile() As FileControl
    Get
      Return _ReadFile
    End Get
  End Property

  Public Sub New(ByVal aReadFile As FileControl)
    _ReadFile = aReadFile
    Opened = False
  End Sub


  ''' <summary>ファイルは読み込み中であるか否か</summary>
  Private Opened As Boolean = False
  ''' <summary>
  ''' 現在のファイルの状態
  ''' </summary>
  ''' <value></value>
  ''' <returns>
  ''' true。現在のファイルは今現在読込中である
  ''' false。現在のファイルは今現在読込していない
  ''' </returns>
  ''' <remarks></remarks>
  Public ReadOnly Property IsOpened() As Boolean
    Get
      Return Opened
    End Get
  End Property

  ''' <summary>
  ''' 読込開始処理
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub BeginRead()
    ' FileMode.Open requires the file to exist; a missing file raises FileNotFoundException and
    ' leaves Opened False.
    MyFileStream = New FileStream(_ReadFile.FileName.Full, FileMode.Open, FileAccess.Read)
    MyStreamReader = New StreamReader(MyFileStream, Encoding.GetEncoding("Shift_JIS"))
    Opened = True
  End Sub

  ''' <summary>
  ''' 読込行データをテキストで読込む
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function ReadLine() As String
    ' Returns Nothing once the end of the file is reached, which callers can use to end their read
    ' loop.
    Return MyStreamReader.ReadLine
  End Function

  ''' <summary>
  ''' 読込完了処理
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub EndRead()
    ' The reader is closed before the stream it wraps, and both are cleared so they can't be
    ' reused.
    MyStreamReader.Close()
    MyStreamReader = Nothing

    MyFileStream.Close()
    MyFileStream = Nothing

    Opened = False
  End Sub

#Region "IDisposable Support"
  Public Sub Dispose() Implements IDisposable.Dispose
    ' The Opened flag prevents a second close after an explicit EndRead.
    If Opened Then EndRead()
  End Sub
#End Region

End Class
End Namespace
