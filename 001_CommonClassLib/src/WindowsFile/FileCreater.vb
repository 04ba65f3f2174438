' Writes text lines to a file in Shift_JIS. Create deletes any existing file and opens a new
' stream, WriteLine appends lines, and Complete closes the writer and then the stream. Dispose
' calls Complete only while the file is still open, so disposing after Complete, or without ever
' calling Create, does nothing.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Text

Namespace WindowsFile
Public Class FileCreater : Implements IDisposable
  Private MyFileStream As FileStream = Nothing
  Private MyStreamWriter As StreamWriter = Nothing

  Private _CreateFile As FileControl = Nothing

  ''' <summary>
  ''' 作成するファイル
  ''' </summary>
  ''' <value></value>
  ''' <returns>作成するファイル</returns>
  ''' <remarks></remarks>
  Public ReadOnly Property CreateFile() As FileControl
    Get
      Return _CreateFile
    End Get
  End Property

  Public Sub New(ByVal aCreateFile As FileControl)
    _CreateFile = aCreateFile
    Opened = False
  End Sub

  ''' <summary>ファイルは書き込み中であるか否か</summary>
  Private Opened As Boolean = False
  ''' <summary>
  ''' 現在のファイルの状態
  ''' </summary>
  ''' <value></value>
  ''' <returns>
  ''' true。現在のファイルは今現在書き込み中である
  ''' false。現在のファイルは今現在書き込みしていない
  ''' </returns>
  ''' <remarks></remarks>
  Public ReadOnly Property IsOpened() As Boolean
    Get
      Return Opened
    End Get
  End Property

  ''' <summary>
  ''' ファイルの生成
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Create()
    ' Deleting first guarantees that the file starts empty.
    If _CreateFile.Exists Then _CreateFile.Delete()

    MyFileStream = _CreateFile.Create()
    ' Every line written goes through this writer, so it is encoded as Shift_JIS.
    MyStreamWriter = New StreamWriter(MyFileStream, Encoding.GetEncoding("Shift_JIS"))

    Opened = True
  End Sub

  ''' <summary>
  ''' 現在の書き込み中の行の末尾に行終端文字列を書き込む
  ''' </summary>
  ''' <param name="aValue">書込保存する値</param>
  ''' <remarks></remarks>
  Public Overridable Sub WriteLine(ByVal aValue As String)
    MyStreamWriter.WriteLine(aValue)
  End Sub

  ''' <summary>
  ''' ファイルの書き込み終了処理
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Complete()
    ' The writer is closed before the stream, so its buffered text is flushed into the file before
    ' the stream shuts.
    MyStreamWriter.Close()
    MyStreamWriter = Nothing

    MyFileStream.Close()
    MyFileStream = Nothing

    Opened = False
  End Sub

#Region "IDisposable Support"
  Public Sub Dispose() Implements IDisposable.Dispose
    ' The Opened flag prevents a second close after an explicit Complete.
    If Opened Then Complete()
  End Sub
#End Region

End Class
End Namespace
