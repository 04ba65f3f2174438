' Gives the program typed access to the 顧客マスター table, keyed by the integer 顧客ID. A caller builds
' it over a shared PostgreSQLDbAccessor, loads rows with one of its selects, then reads them
' through getData. Besides the primary-key methods, it offers two selects filtered by 取引区分, which
' can match many customers. One of them adds an explicit ascending order on カイシャメイ, while selects
' without an order list rely on the default defined here or in the base. Update and delete act
' only through the primary key.
Option Explicit On
Option Strict On
Option Infer Off

Imports CommonClassLib.Accessor.Db

Namespace Accessor.Db.Tables.PostgreSQL

    ''' <summary>
    ''' Row type, field enum and table name must all refer to the same table, because the base class
    ''' is generic only over the row type.
    ''' </summary>
    Public Class 顧客マスターTableAccessor

        Inherits PostgreSQLDbTableAccessor(Of Types.Db.Tables.PostgreSQL.顧客マスターTableDataSetType)

        '/// <summary>
        '/// テーブル名称
        '/// </summary>
        '/// <remarks></remarks>
        Private Const TARGET_TABLE_NAME As String = "顧客マスター"

        '/// <summary>
        '/// コンストラクタ
        '/// </summary>
        '/// <param name="accessor"></param>
        Public Sub New(ByVal accessor As PostgreSQLDbAccessor)
            ' A new controller is built for each accessor and handed to the base constructor along
            ' with the table name.
            MyBase.New(accessor, New 顧客マスターDataSetControler(), 顧客マスターTableAccessor.TARGET_TABLE_NAME)
        End Sub

        ''' <summary>
        ''' Public wrapper over the base _getData, typed to 顧客マスターTableDataSetType.
        ''' </summary>
        Public Function getData() As List(Of Types.Db.Tables.PostgreSQL.顧客マスターTableDataSetType)
            Return Me._getData()
        End Function

        ''' <summary>
        ''' The index goes through unchanged, so range handling is left to the base _getData.
        ''' </summary>
        Public Function getData(ByVal index As Integer) As Types.Db.Tables.PostgreSQL.顧客マスターTableDataSetType
            Return Me._getData(index)
        End Function

        '/// <summary>
        '/// 全行を取得する際のデフォルトオーダー句設定
        '/// </summary>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Protected Overrides Function SetOrderForSelectAll() As List(Of Types.DB.OrderParamType)
            Dim targetOrders As New List(Of Types.DB.OrderParamType)
            ' The default order for selecting all rows is ascending 会社名, one column only.
            targetOrders.Add(New Types.DB.OrderParamType(Types.Db.Tables.PostgreSQL.顧客マスターTableFieldsType.会社名, Types.DB.OrderParamType.OrderPatterns._ASC))
            Return targetOrders
        End Function


        '/// <summary>
        '/// 取引区分で検索
        '/// </summary>
        '/// <param name="取引区分"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function SelectBy取引区分(ByVal 取引区分 As String) As Boolean
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' 取引区分 is not a key, so this one equality condition can load any number of rows,
            ' including none.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客マスターTableFieldsType.取引区分, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 取引区分))
            ' No order list is passed, so the order of these rows is left to the base Select
            ' overload.
            Return Me.Select(targetKeys)
        End Function

        '/// <summary>
        '/// 取引区分＋会社名フリガナ昇順で検索
        '/// </summary>
        '/// <param name="取引区分"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function SelectBy取引区分フリガナ昇順(ByVal 取引区分 As String) As Boolean
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' This is the same filter as SelectBy取引区分; the two differ only in the order list
            ' passed next.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客マスターTableFieldsType.取引区分, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 取引区分))
            Dim targetOrders As New List(Of Types.DB.OrderParamType)
            ' An explicit ascending sort on カイシャメイ is passed here rather than relying on the 会社名
            ' default above.
            targetOrders.Add(New Types.DB.OrderParamType(Types.Db.Tables.PostgreSQL.顧客マスターTableFieldsType.カイシャメイ, Types.DB.OrderParamType.OrderPatterns._ASC))
            ' Uses the base Select overload that takes both a key list and an order list.
            Return Me.Select(targetKeys, targetOrders)
        End Function

        '/// <summary>
        '/// プライマリキーで検索
        '/// </summary>
        '/// <param name="顧客ID"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function SelectByKey(ByVal 顧客ID As Integer) As Boolean
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' The Integer 顧客ID is passed as the key value; an equality condition on the primary
            ' key matches at most one row.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客マスターTableFieldsType.顧客ID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 顧客ID))
            Return Me.Select(targetKeys)
        End Function


        '/// <summary>
        '/// プライマリキーで更新
        '/// </summary>
        '/// <param name="顧客ID"></param>
        '/// <param name="updateDatas"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function UpdateByKey(ByVal 顧客ID As Integer, ByVal updateDatas As List(Of Types.DB.FieldValueType)) As Integer
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' Only the fields in updateDatas are sent, and the Integer count from the base Update
            ' is returned unchanged.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客マスターTableFieldsType.顧客ID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 顧客ID))
            Return Me.Update(targetKeys, updateDatas)
        End Function


        '/// <summary>
        '/// プライマリキーで削除
        '/// </summary>
        '/// <param name="顧客ID"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function DeleteByKey(ByVal 顧客ID As Integer) As Integer
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' The equality condition on 顧客ID limits the base Delete to the one customer row with
            ' that key.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客マスターTableFieldsType.顧客ID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 顧客ID))
            Return Me.Delete(targetKeys)
        End Function

    End Class

    ''' <summary>
    ''' Binds the generic controller to this row type and adds nothing else; it is created only in
    ''' the accessor's constructor.
    ''' </summary>
    Friend Class 顧客マスターDataSetControler
        Inherits DataSetControler(Of Types.Db.Tables.PostgreSQL.顧客マスターTableDataSetType)

        Protected Friend Sub New()
        End Sub
    End Class

End Namespace
