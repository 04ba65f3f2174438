' Gives the program typed access to the 顧客ランクマスター table, keyed by the integer ランクID. It binds the
' generic PostgreSQL table accessor to this table's row type, name and controller. Select, update
' and delete by key each build a one-entry condition list on ランクID for the base class. Rows from a
' select are read back through getData.
Option Explicit On
Option Strict On
Option Infer Off

Imports CommonClassLib.Accessor.Db

Namespace Accessor.Db.Tables.PostgreSQL

    ''' <summary>
    ''' Row type, field enum and table name constant must all name the same table; only the row type
    ''' is checked by the generic base.
    ''' </summary>
    Public Class 顧客ランクマスターTableAccessor

        Inherits PostgreSQLDbTableAccessor(Of Types.Db.Tables.PostgreSQL.顧客ランクマスターTableDataSetType)

        '/// <summary>
        '/// テーブル名称
        '/// </summary>
        '/// <remarks></remarks>
        Private Const TARGET_TABLE_NAME As String = "顧客ランクマスター"

        '/// <summary>
        '/// コンストラクタ
        '/// </summary>
        '/// <param name="accessor"></param>
        Public Sub New(ByVal accessor As PostgreSQLDbAccessor)
            ' Each accessor gets its own controller instance, passed to the base constructor
            ' together with the table name.
            MyBase.New(accessor, New 顧客ランクマスターDataSetControler(), 顧客ランクマスターTableAccessor.TARGET_TABLE_NAME)
        End Sub

        ''' <summary>
        ''' Public wrapper over the base _getData, typed to 顧客ランクマスターTableDataSetType.
        ''' </summary>
        Public Function getData() As List(Of Types.Db.Tables.PostgreSQL.顧客ランクマスターTableDataSetType)
            Return Me._getData()
        End Function

        ''' <summary>
        ''' The index is passed unchanged, so bounds checking is left to the base _getData.
        ''' </summary>
        Public Function getData(ByVal index As Integer) As Types.Db.Tables.PostgreSQL.顧客ランクマスターTableDataSetType
            Return Me._getData(index)
        End Function

        '/// <summary>
        '/// 全行を取得する際のデフォルトオーダー句設定
        '/// </summary>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Protected Overrides Function SetOrderForSelectAll() As List(Of Types.DB.OrderParamType)
            Dim targetOrders As New List(Of Types.DB.OrderParamType)
            ' The default order for selecting all rows is ascending ランクID.
            targetOrders.Add(New Types.DB.OrderParamType(Types.Db.Tables.PostgreSQL.顧客ランクマスターTableFieldsType.ランクID, Types.DB.OrderParamType.OrderPatterns._ASC))
            Return targetOrders
        End Function


        '/// <summary>
        '/// プライマリキーで検索
        '/// </summary>
        '/// <param name="ランクID"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function SelectByKey(ByVal ランクID As Integer) As Boolean
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' A single equality condition on the primary key matches at most one row; the base
            ' Select's Boolean result is passed back unchanged.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客ランクマスターTableFieldsType.ランクID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, ランクID))
            Return Me.Select(targetKeys)
        End Function


        '/// <summary>
        '/// プライマリキーで更新
        '/// </summary>
        '/// <param name="ランクID"></param>
        '/// <param name="updateDatas"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function UpdateByKey(ByVal ランクID As Integer, ByVal updateDatas As List(Of Types.DB.FieldValueType)) As Integer
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' Only the fields in updateDatas are passed on, and the Integer count from the base
            ' Update is returned as is.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客ランクマスターTableFieldsType.ランクID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, ランクID))
            Return Me.Update(targetKeys, updateDatas)
        End Function


        '/// <summary>
        '/// プライマリキーで削除
        '/// </summary>
        '/// <param name="ランクID"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function DeleteByKey(ByVal ランクID As Integer) As Integer
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' An equality condition on ランクID limits the base Delete to the one row with that key.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.顧客ランクマスターTableFieldsType.ランクID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, ランクID))
            Return Me.Delete(targetKeys)
        End Function

    End Class

    ''' <summary>
    ''' Only binds the generic controller to this row type; the Protected Friend constructor keeps
    ''' creation inside this assembly.
    ''' </summary>
    Friend Class 顧客ランクマスターDataSetControler
        Inherits DataSetControler(Of Types.Db.Tables.PostgreSQL.顧客ランクマスターTableDataSetType)

        Protected Friend Sub New()
        End Sub
    End Class

End Namespace
