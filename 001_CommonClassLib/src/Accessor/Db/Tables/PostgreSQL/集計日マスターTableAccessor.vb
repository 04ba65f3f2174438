' Gives the program typed access to the 集計日マスター table, keyed by the integer F_Y. Key-based select,
' update and delete each wrap F_Y in one equality condition for the generic PostgreSQL base
' accessor. SelectByMaxFY instead passes a raw WHERE string that picks the rows holding the
' largest F/Y value. Rows loaded by any select are read back through getData.
Option Explicit On
Option Strict On
Option Infer Off

Imports CommonClassLib.Accessor.Db

Namespace Accessor.Db.Tables.PostgreSQL

    ''' <summary>
    ''' The field enum names the column F_Y, but the raw SQL in SelectByMaxFY writes it as "F/Y";
    ''' the two must be kept in step by hand.
    ''' </summary>
    Public Class 集計日マスターTableAccessor

        Inherits PostgreSQLDbTableAccessor(Of Types.Db.Tables.PostgreSQL.集計日マスターTableDataSetType)

        '/// <summary>
        '/// テーブル名称
        '/// </summary>
        '/// <remarks></remarks>
        Private Const TARGET_TABLE_NAME As String = "集計日マスター"

        '/// <summary>
        '/// コンストラクタ
        '/// </summary>
        '/// <param name="accessor"></param>
        Public Sub New(ByVal accessor As PostgreSQLDbAccessor)
            ' The controller and the table name constant go to the base constructor, and each
            ' accessor gets its own controller.
            MyBase.New(accessor, New 集計日マスターDataSetControler(), 集計日マスターTableAccessor.TARGET_TABLE_NAME)
        End Sub

        ''' <summary>
        ''' Public wrapper over the base _getData, typed to 集計日マスターTableDataSetType.
        ''' </summary>
        Public Function getData() As List(Of Types.Db.Tables.PostgreSQL.集計日マスターTableDataSetType)
            Return Me._getData()
        End Function

        ''' <summary>
        ''' The index is passed through unchanged, so any bounds check is left to the base _getData.
        ''' </summary>
        Public Function getData(ByVal index As Integer) As Types.Db.Tables.PostgreSQL.集計日マスターTableDataSetType
            Return Me._getData(index)
        End Function

        '/// <summary>
        '/// 全行を取得する際のデフォルトオーダー句設定
        '/// </summary>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Protected Overrides Function SetOrderForSelectAll() As List(Of Types.DB.OrderParamType)
            Dim targetOrders As New List(Of Types.DB.OrderParamType)
            ' The default order for selecting all rows is ascending F_Y, so the largest value
            ' comes last.
            targetOrders.Add(New Types.DB.OrderParamType(Types.Db.Tables.PostgreSQL.集計日マスターTableFieldsType.F_Y, Types.DB.OrderParamType.OrderPatterns._ASC))
            Return targetOrders
        End Function


        '/// <summary>
        '/// プライマリキーで検索
        '/// </summary>
        '/// <param name="F_Y"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function SelectByKey(ByVal F_Y As Integer) As Boolean
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' The Integer F_Y is passed as the key value, and one equality condition on the
            ' primary key matches at most one row.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.集計日マスターTableFieldsType.F_Y, Types.DB.KeyParamType.ConditionPatterns._EQUAL, F_Y))
            Return Me.Select(targetKeys)
        End Function


        '/// <summary>
        '/// 最大のインデックス項目を取得
        '/// </summary>
        '/// <remarks></remarks>
        Public Function SelectByMaxFY() As Boolean
            ' "F/Y" must be double-quoted because a slash is not allowed in an unquoted PostgreSQL
            ' identifier. For example, with values 5, 6 and 7 stored, the subquery yields 7 and
            ' only rows with 7 match. On an empty table MAX gives NULL and nothing matches. The
            ' table name is written out here rather than taken from TARGET_TABLE_NAME, so a rename
            ' must change both.
            Dim whereString As String = """F/Y"" = (SELECT MAX(""F/Y"") FROM " & "集計日マスター" & ")"
            ' Uses the base Select overload that takes raw WHERE text, not a key list.
            Return MyBase.Select(whereString)
        End Function

        '/// <summary>
        '/// プライマリキーで更新
        '/// </summary>
        '/// <param name="F_Y"></param>
        '/// <param name="updateDatas"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function UpdateByKey(ByVal F_Y As Integer, ByVal updateDatas As List(Of Types.DB.FieldValueType)) As Integer
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' The Integer count from the base Update is returned as is.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.集計日マスターTableFieldsType.F_Y, Types.DB.KeyParamType.ConditionPatterns._EQUAL, F_Y))
            Return Me.Update(targetKeys, updateDatas)
        End Function


        '/// <summary>
        '/// プライマリキーで削除
        '/// </summary>
        '/// <param name="F_Y"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function DeleteByKey(ByVal F_Y As Integer) As Integer
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' A single equality condition on the primary key limits the base Delete to at most one
            ' row.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.集計日マスターTableFieldsType.F_Y, Types.DB.KeyParamType.ConditionPatterns._EQUAL, F_Y))
            Return Me.Delete(targetKeys)
        End Function


    End Class

    ''' <summary>
    ''' Only binds the generic controller to this row type; it is created in the accessor's
    ''' constructor.
    ''' </summary>
    Friend Class 集計日マスターDataSetControler
        Inherits DataSetControler(Of Types.Db.Tables.PostgreSQL.集計日マスターTableDataSetType)

        Protected Friend Sub New()
        End Sub
    End Class

End Namespace
