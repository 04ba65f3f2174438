' Gives the program typed access to the 顧客担当者マスター table, whose rows are addressed by the pair 顧客ID
' and 担当者ID. Selects either take both IDs to reach one row, or take 顧客ID alone to load every
' contact of a customer. Update and delete always need both IDs, and their parameter order differs
' from the select. Rows from a select are read back through getData, by default in 氏名 order.
Option Explicit On
Option Strict On
Option Infer Off

Imports CommonClassLib.Accessor.Db

Namespace Accessor.Db.Tables.PostgreSQL

    ''' <summary>
    ''' Row type, field enum and table name constant must all refer to this same table.
    ''' </summary>
    Public Class 顧客担当者マスターTableAccessor

        Inherits PostgreSQLDbTableAccessor(Of Types.Db.Tables.PostgreSQL.顧客担当者マスターTableDataSetType)

        '/// <summary>
        '/// テーブル名称
        '/// </summary>
        '/// <remarks></remarks>
        Private Const TARGET_TABLE_NAME As String = "顧客担当者マスター"

        '/// <summary>
        '/// コンストラクタ
        '/// </summary>
        '/// <param name="accessor"></param>
        Public Sub New(ByVal accessor As PostgreSQLDbAccessor)
            ' A separate controller is built for each accessor and passed to the base constructor
            ' with the table name.
            MyBase.New(accessor, New 顧客担当者マスターDataSetControler(), 顧客担当者マスターTableAccessor.TARGET_TABLE_NAME)
        End Sub

        ''' <summary>
        ''' Public wrapper over the base _getData, typed to 顧客担当者マスターTableDataSetType.
        ''' </summary>
        Public Function getData() As List(Of Types.Db.Tables.PostgreSQL.顧客担当者マスターTableDataSetType)
            Return Me._getData()
        End Function

        ''' <summary>
        ''' The index goes through unchanged, so range handling is left to the base _getData.
        ''' </summary>
        Public Function getData(ByVal index As Integer) As Types.Db.Tables.PostgreSQL.顧客担当者マスターTableDataSetType
            Return Me._getData(index)
        End Function

        '/// <summary>
        '/// 全行を取得する際のデフォルトオーダー句設定
        '/// </summary>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Protected Overrides Function SetOrderForSelectAll() As List(Of Types.DB.OrderParamType)
            Dim targetOrders As New List(Of Types.DB.OrderParamType)
            ' The default order for selecting all rows is ascending 氏名, not either key.
            targetOrders.Add(New Types.DB.OrderParamType(Types.Db.Tables.PostgreSQL.顧客担当者マスターTableFieldsType.氏名, Types.DB.OrderParamType.OrderPatterns._ASC))
            Return targetOrders
        End Function

        '/// <summary>
        '/// プライマリキーで検索
        '/// </summary>
        '/// <param name="顧客ID"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function SelectByKey(ByVal 顧客ID As Integer) As Boolean
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' Only half of the key is used here, so this loads every contact row of one customer,
            ' from none to many.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客担当者マスターTableFieldsType.顧客ID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 顧客ID))
            Return Me.Select(targetKeys)
        End Function


        '/// <summary>
        '/// プライマリキーで検索
        '/// </summary>
        '/// <param name="顧客ID"></param>
        '/// <param name="担当者ID"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function SelectByKey(ByVal 顧客ID As Integer, ByVal 担当者ID As Integer) As Boolean
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' Both conditions go in one list, so the base Select receives them together; with the
            ' full key this matches at most one row.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客担当者マスターTableFieldsType.顧客ID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 顧客ID))
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客担当者マスターTableFieldsType.担当者ID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 担当者ID))
            Return Me.Select(targetKeys)
        End Function


        '/// <summary>
        '/// プライマリキーで更新
        '/// </summary>
        '/// <param name="顧客ID"></param>
        '/// <param name="updateDatas"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function UpdateByKey(ByVal 担当者ID As Integer, ByVal 顧客ID As Integer, ByVal updateDatas As List(Of Types.DB.FieldValueType)) As Integer
            ' Parameters come 担当者ID first, then 顧客ID, the reverse of SelectByKey. Both are
            ' Integer, so swapping the arguments still compiles but targets a different row.
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客担当者マスターTableFieldsType.担当者ID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 担当者ID))
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客担当者マスターTableFieldsType.顧客ID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 顧客ID))
            ' The Integer count from the base Update is returned unchanged.
            Return Me.Update(targetKeys, updateDatas)
        End Function


        '/// <summary>
        '/// プライマリキーで削除
        '/// </summary>
        '/// <param name="顧客ID"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function DeleteByKey(ByVal 担当者ID As Integer, ByVal 顧客ID As Integer) As Integer
            ' The order is again 担当者ID first, then 顧客ID. A swapped call compiles, but it deletes a
            ' different contact row or none.
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客担当者マスターTableFieldsType.担当者ID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 担当者ID))
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客担当者マスターTableFieldsType.顧客ID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 顧客ID))
            ' The base Delete receives both key conditions together, so it is limited to the one
            ' row with this key pair.
            Return Me.Delete(targetKeys)
        End Function


    End Class

    ''' <summary>
    ''' Binds the generic controller to this row type and adds nothing else; it is created only in
    ''' the accessor's constructor.
    ''' </summary>
    Friend Class 顧客担当者マスターDataSetControler
        Inherits DataSetControler(Of Types.Db.Tables.PostgreSQL.顧客担当者マスターTableDataSetType)

        Protected Friend Sub New()
        End Sub
    End Class

End Namespace
