Option Explicit On
Option Strict On

Imports System.IO

Namespace WindowsFile
''' <summary>
''' Holds one file path, fixed at construction; every member works on that same path.
''' </summary>
Public Class FileControl
  ''' <summary>
  ''' ファイル名型
  ''' </summary>
  ''' <remarks></remarks>
  Public Structure FileNameType
    Dim Full As String      'フルパスファイル名
    Dim Purity As String    '純粋ファイル名
  End Structure

  Private _FileName As FileNameType

  Public Sub New(ByVal aFileFullName As String)
    ' Only Nothing is rejected here; an empty string passes and fails later, when a File method is
    ' called with it.
    If IsNothing(aFileFullName) Then Throw New ArgumentNullException

    _FileName.Full = aFileFullName
    _FileName.Purity = Path.GetFileName(aFileFullName)
  End Sub

  ''' <summary>
  ''' ファイル名を取得する
  ''' </summary>
  ''' <value>ファイル名</value>
  ''' <returns>ファイル名</returns>
  ''' <remarks></remarks>
  Public Overridable ReadOnly Property FileName() As FileNameType
    Get
      ' FileNameType is a structure, so callers get a copy and changing its fields does not alter
      ' this instance's path.
      Return _FileName
    End Get
  End Property

  ''' <summary>
  ''' ファイルを生成する
  ''' </summary>
  ''' <returns>生成したファイル</returns>
  ''' <remarks></remarks>
  Public Overridable Function Create() As FileStream
    Return File.Create(_FileName.Full)
  End Function

  ''' <summary>
  ''' ファイルを削除する
  ''' </summary>
  ''' <remarks></remarks>
  Public Overridable Sub Delete()
    File.Delete(_FileName.Full)
  End Sub

  ''' <summary>
  ''' ファイルは存在するか
  ''' </summary>
  ''' <returns>True:存在する, False:存在しない</returns>
  ''' <remarks></remarks>
  Public Overridable Function Exists() As Boolean
    Return File.Exists(_FileName.Full)
  End Function

  ''' <summary>
  ''' 対象のファイルがCSV形式のファイルであるか否かを判定する
  ''' </summary>
  ''' <returns>
  ''' True:CSV形式のファイルである
  ''' False:CSV形式のファイルではない
  ''' </returns>
  ''' <remarks></remarks>
  Public Overridable Function IsCSVFile() As Boolean
    ' Only the name part is tested and case is ignored: "C:\out\list.Csv" matches, "list.csv.bak"
    ' does not.
    Return (_FileName.Purity.ToUpper Like "*.CSV")
  End Function

  ''' <summary>
  ''' 対象のファイルがXML形式のファイルであるか否かを判定する
  ''' </summary>
  ''' <returns>
  ''' True:XML形式のファイルである
  ''' False:XML形式のファイルではない
  ''' </returns>
  ''' <remarks></remarks>
  Public Overridable Function IsXMLFile() As Boolean
    Return (_FileName.Purity.ToUpper Like "*.XML")
  End Function

End Class
End Namespace
