' Gives the program typed access to the 訪問ランクマスター table. It binds the generic PostgreSQL table
' accessor to this table's row type, its table name and its own data-set controller. A caller
' builds it over a shared PostgreSQLDbAccessor, runs a select, then reads rows through getData.
' Each key method wraps 訪問ランクID in one equality condition and passes it to the base Select, Update
' or Delete.
Option Explicit On
Option Strict On
Option Infer Off

Imports CommonClassLib.Accessor.Db

Namespace Accessor.Db.Tables.PostgreSQL

    ''' <summary>
    ''' Unlike the other master accessors here, this key is a String, so callers pass 訪問ランクID as
    ''' text.
    ''' </summary>
    Public Class 訪問ランクマスターTableAccessor

        Inherits PostgreSQLDbTableAccessor(Of Types.Db.Tables.PostgreSQL.訪問ランクマスターTableDataSetType)

        '/// <summary>
        '/// テーブル名称
        '/// </summary>
        '/// <remarks></remarks>
        Private Const TARGET_TABLE_NAME As String = "訪問ランクマスター"

        '/// <summary>
        '/// コンストラクタ
        '/// </summary>
        '/// <param name="accessor"></param>
        Public Sub New(ByVal accessor As PostgreSQLDbAccessor)
            ' Each accessor builds its own controller instance and passes it to the base
            ' constructor together with the table name constant.
            MyBase.New(accessor, New 訪問ランクマスターDataSetControler(), 訪問ランクマスターTableAccessor.TARGET_TABLE_NAME)
        End Sub

        ''' <summary>
        ''' Public wrapper over the base _getData, with the row type fixed to
        ''' 訪問ランクマスターTableDataSetType.
        ''' </summary>
        Public Function getData() As List(Of Types.Db.Tables.PostgreSQL.訪問ランクマスターTableDataSetType)
            Return Me._getData()
        End Function

        ''' <summary>
        ''' The index goes through unchanged, so any range check is left to the base _getData.
        ''' </summary>
        Public Function getData(ByVal index As Integer) As Types.Db.Tables.PostgreSQL.訪問ランクマスターTableDataSetType
            Return Me._getData(index)
        End Function

        '/// <summary>
        '/// 全行を取得する際のデフォルトオーダー句設定
        '/// </summary>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Protected Overrides Function SetOrderForSelectAll() As List(Of Types.DB.OrderParamType)
            Dim targetOrders As New List(Of Types.DB.OrderParamType)
            ' One ascending sort column, 訪問ランクID, is the default order for selecting all rows;
            ' more sort columns go after it in this list.
            targetOrders.Add(New Types.DB.OrderParamType(Types.Db.Tables.PostgreSQL.訪問ランクマスターTableFieldsType.訪問ランクID, Types.DB.OrderParamType.OrderPatterns._ASC))
            Return targetOrders
        End Function


        '/// <summary>
        '/// プライマリキーで検索
        '/// </summary>
        '/// <param name="訪問ランクID"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function SelectByKey(ByVal 訪問ランクID As String) As Boolean
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' A single equality condition on the primary key can match at most one row; the base
            ' Select's Boolean result is returned unchanged.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.訪問ランクマスターTableFieldsType.訪問ランクID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 訪問ランクID))
            Return Me.Select(targetKeys)
        End Function


        '/// <summary>
        '/// プライマリキーで更新
        '/// </summary>
        '/// <param name="訪問ランクID"></param>
        '/// <param name="updateDatas"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function UpdateByKey(ByVal 訪問ランクID As String, ByVal updateDatas As List(Of Types.DB.FieldValueType)) As Integer
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            ' Only the fields listed in updateDatas are passed on, and the Integer count from the
            ' base Update is returned as is.
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.訪問ランクマスターTableFieldsType.訪問ランクID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 訪問ランクID))
            Return Me.Update(targetKeys, updateDatas)
        End Function


        '/// <summary>
        '/// プライマリキーで削除
        '/// </summary>
        '/// <param name="訪問ランクID"></param>
        '/// <returns></returns>
        '/// <remarks></remarks>
        Public Overloads Function DeleteByKey(ByVal 訪問ランクID As String) As Integer
            Dim targetKeys As New List(Of Types.DB.KeyParamType)
            targetKeys.Add(New Types.DB.KeyParamType(Types.Db.Tables.PostgreSQL.訪問ランクマスターTableFieldsType.訪問ランクID, Types.DB.KeyParamType.ConditionPatterns._EQUAL, 訪問ランクID))
            ' A single equality condition on the primary key limits the base Delete to at most one
            ' row.
            Return Me.Delete(targetKeys)
        End Function

    End Class

    ''' <summary>
    ''' Adds nothing beyond binding the generic controller to this row type; the Protected Friend
    ''' constructor limits creation to this assembly and subclasses.
    ''' </summary>
    Friend Class 訪問ランクマスターDataSetControler
        Inherits DataSetControler(Of Types.Db.Tables.PostgreSQL.訪問ランクマスターTableDataSetType)

        Protected Friend Sub New()
        End Sub
    End Class

End Namespace
