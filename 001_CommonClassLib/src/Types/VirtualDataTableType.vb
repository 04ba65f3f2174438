' Wraps one in-memory DataTable whose columns a subclass supplies through SetColumns. Create must
' run first: it builds the table under the name given to the constructor and sets the Created
' flag. Until then, GetNewRow, AddRow, ClearRows, GetDataOf and GetCountOf all dereference a table
' that is still Nothing. AddRow and AddRows copy incoming rows by column name into rows of this
' table.
Option Explicit On
Option Strict On

Namespace Types
''' <summary>
''' 仮データテーブル処理クラス
''' </summary>
''' <remarks></remarks>
Public MustInherit Class VirtualDataTableType

  ''' <summary>仮データテーブル名</summary>
  Private _TableName As String = Nothing

#Region "各フィールドの定義"
  ''' <summary>仮データテーブル・オブジェクト</summary>
  Protected MyDataTable As DataTable = Nothing
  ''' <summary>仮データテーブル・作成済みであるか</summary>
  Protected Created As Boolean = False
#End Region

#Region "サブクラスで定義しなければいけない関数"
  ''' <summary>列定義を設定する</summary>
  ''' <param name="aMyColumns">設定する列定義</param>
  ''' <remarks></remarks>
  Protected MustOverride Sub SetColumns(ByRef aMyColumns As DataColumnCollection)
#End Region

#Region "当クラスのメソッドの定義"
  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  ''' <param name="aTableName">仮データテーブル名</param>
  ''' <remarks></remarks>
  Protected Sub New(ByVal aTableName As String)
    _TableName = aTableName
    ' A new instance starts with no table, so IsCreated reports False until Create succeeds.
    MyDataTable = Nothing : Created = False
  End Sub
#End Region

#Region "サブクラスで定義しなくてもよい関数"
  ''' <summary>
  ''' 仮データテーブル名を取得
  ''' </summary>
  ''' <value></value>
  ''' <returns>仮データテーブル名</returns>
  ''' <remarks></remarks>
  Public ReadOnly Property TableName() As String
    Get
      Return _TableName
    End Get
  End Property

  ''' <summary>
  ''' 仮データテーブルの格納領域を生成する
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Create()
    ' Calling Create again discards the previous table and all of its rows before building a fresh
    ' one.
    If Created = True Then MyDataTable = Nothing : Created = False

    Dim Table As New DataTable(_TableName)
    Try
      Table.Columns.Clear()
      ' The subclass adds its column definitions to the new table's column collection here.
      SetColumns(Table.Columns)
      Table.Rows.Clear()

      ' The table is published only after SetColumns succeeds. If SetColumns throws, MyDataTable
      ' stays Nothing and Created stays False.
      MyDataTable = Table
      Created = True
    Catch ex As Exception
      Throw ex
    Finally
      Table = Nothing
    End Try
  End Sub

  ''' <summary>
  ''' これから作る新しい行データの生成
  ''' </summary>
  ''' <returns>新しい行データ</returns>
  ''' <remarks></remarks>
  Public Overridable Function GetNewRow() As DataRow
    ' Returns a row with this table's schema that is not yet part of the table. AddRow copies its
    ' values into another new row; it does not add this row itself.
    Return MyDataTable.NewRow
  End Function

  ''' <summary>
  ''' 仮データテーブルに行データを追加する
  ''' </summary>
  ''' <param name="aRowData">加えたい行データ</param>
  ''' <remarks></remarks>
  Public Overridable Sub AddRow(ByVal aRowData As DataRow)
    ' Matches columns by name. For example, if the source row has columns A and B and this table
    ' has A and C, A is copied, C gets its DefaultValue, and B is ignored.
    Dim Row As DataRow = MyDataTable.NewRow
    Dim DataColumn As DataColumn = Nothing

    With Row
      For Each DataColumn In MyDataTable.Columns
        If (aRowData.Table.Columns.IndexOf(DataColumn.ColumnName) <> -1) Then
          Row.Item(DataColumn.ColumnName) = aRowData.Item(DataColumn.ColumnName)
        Else
          Row.Item(DataColumn.ColumnName) = DataColumn.DefaultValue
        End If
      Next
    End With

    MyDataTable.Rows.Add(Row)
  End Sub

  ''' <summary>
  ''' 複数行データを追加する
  ''' </summary>
  ''' <param name="aRowsData">複数行データ</param>
  ''' <remarks></remarks>
  Public Overridable Sub AddRows(ByVal aRowsData As DataRowCollection)
    ' Each row goes through AddRow, so a subclass that overrides AddRow also changes how AddRows
    ' behaves.
    For Each Row As DataRow In aRowsData
      AddRow(Row)
    Next
  End Sub

  ''' <summary>
  ''' すべての行データを削除する
  ''' </summary>
  ''' <remarks></remarks>
  Public Overridable Sub ClearRows()
    MyDataTable.Rows.Clear()
  End Sub

  Public Enum GetDataType As Integer
    ''' <summary>仮データテーブル・オブジェクト</summary>
    DataTable = 0
    ''' <summary>仮データテーブルの列</summary>
    Columns = 1
    ''' <summary>仮データテーブルの行</summary>
    Rows = 2
  End Enum
  ''' <summary>
  ''' 保有しているデータの要求
  ''' </summary>
  ''' <param name="aDataType">データの種類</param>
  ''' <returns>要求されたデータ</returns>
  ''' <remarks></remarks>
  Public Function GetDataOf(ByVal aDataType As GetDataType) As Object
    ' A value outside the enum returns Nothing instead of raising an error.
    Select Case aDataType
      Case GetDataType.DataTable : Return MyDataTable
      Case GetDataType.Columns : Return MyDataTable.Columns
      Case GetDataType.Rows : Return MyDataTable.Rows
      Case Else : Return Nothing
    End Select
  End Function

  Public Enum GetCountType As Integer
    ''' <summary>仮データテーブル列のデータ数</summary>
    ColumnsCount = 0
    ''' <summary>仮データテーブル行のデータ数</summary>
    RowsCount = 1
  End Enum
  ''' <summary>
  ''' 保有しているデータ数の要求
  ''' </summary>
  ''' <param name="aCountType">データの種類</param>
  ''' <returns>データ数</returns>
  ''' <remarks></remarks>
  Public Function GetCountOf(ByVal aCountType As GetCountType) As Integer
    ' A value outside the enum returns 0.
    Select Case aCountType
      Case GetCountType.ColumnsCount : Return MyDataTable.Columns.Count
      Case GetCountType.RowsCount : Return MyDataTable.Rows.Count
      Case Else : Return 0
    End Select
  End Function

  ''' <summary>
  ''' 仮データテーブルの格納領域を生成が完了しているか
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function IsCreated() As Boolean
    Return Created
  End Function
#End Region

End Class
End Namespace
