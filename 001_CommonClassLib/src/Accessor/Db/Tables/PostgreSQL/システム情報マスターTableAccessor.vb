' Reads and changes the システム情報マスター table on PostgreSQL through the shared table accessor, using
' 日付変更時刻 as the key column. Each instance builds its own controller; the select methods fill it,
' and getData reads the rows back from it. The select, update and delete methods each wrap the
' given time value in one EQUAL key and pass it to the base Select, Update or Delete. SelectAll
' from the base class uses the order defined here.
Namespace Accessor.Db.Tables.PostgreSQL

    Public Class システム情報マスターTableAccessor
        Inherits PostgreSQLDbTableAccessor(Of CommonClassLib.Types.Db.Tables.PostgreSQL.システム情報マスターTableDataSetType)


#Region "メンバー定義"

        ''' <summary>
        ''' テーブル名
        ''' </summary>
        ''' <remarks></remarks>
        Private Const TARGET_TABLE_NAME As String = "システム情報マスター"


#End Region


#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="accessor"></param>
        ''' <remarks></remarks>
        Public Sub New(accessor As PostgreSQLDbAccessor)

            ' Each instance gets its own controller, so getData returns the rows of its own select.
            MyBase.New(accessor, New システム情報マスターDataSetControler(), TARGET_TABLE_NAME)

        End Sub

#End Region

#Region "取得したデータを参照する"

        ''' <summary>
        ''' 取得したデータの全行を参照します.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getData() As List(Of Types.Db.Tables.PostgreSQL.システム情報マスターTableDataSetType)
            ' Returns the rows of this instance's last select that reached the controller.
            Return _getData()
        End Function

        ''' <summary>
        ''' 取得したデータの指定された行を参照します.
        ''' </summary>
        ''' <param name="index"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getData(ByVal index As Integer) As Types.Db.Tables.PostgreSQL.システム情報マスターTableDataSetType
            ' The index goes to the controller unchanged, so the controller's range rules apply.
            Return _getData(index)
        End Function

#End Region

#Region "テーブル操作(select)"

        ''' <summary>
        ''' テーブルの全てのデータを取得する為のオーダーを設定する。
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function SetOrderForSelectAll() As List(Of Types.Db.OrderParamType)

            Dim listParam As New List(Of Types.Db.OrderParamType)

            ' Gives SELECT * FROM システム情報マスター ORDER BY "日付変更時刻" ASC when SelectAll runs.
            listParam.Add(New Types.Db.OrderParamType(Types.Db.Tables.PostgreSQL.システム情報マスターTableFieldsType.日付変更時刻, Types.Db.OrderParamType.OrderPatterns._ASC))

            Return listParam

        End Function

        ''' <summary>
        ''' 該当するキーのレコードをテーブルより取得します.
        ''' </summary>
        ''' <param name="日付変更時刻"></param>
        ''' <returns>取得の成否を返します.</returns>
        ''' <remarks></remarks>
        Public Function SelectBy日付変更時刻(ByVal 日付変更時刻 As String) As Boolean

            Dim listParam As List(Of CommonClassLib.Types.Db.KeyParamType) = New List(Of CommonClassLib.Types.Db.KeyParamType)()

            ' One EQUAL key gives WHERE 1=1 AND "日付変更時刻" = :parameter0, with the given string as
            ' the bound value.
            listParam.Add(New CommonClassLib.Types.Db.KeyParamType(Types.Db.Tables.PostgreSQL.システム情報マスターTableFieldsType.日付変更時刻, CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._EQUAL, 日付変更時刻))

            ' False on any error; the rows held before then stay in the controller.
            Return [Select](listParam)

        End Function

#End Region

#Region "テーブル操作(update)"

        ''' <summary>
        ''' キーに該当するレコードを更新します.
        ''' </summary>
        ''' <param name="日付変更時刻"></param>
        ''' <returns>変更されたレコード数を返します. 失敗した場合は, -1が返されます.</returns>
        ''' <remarks></remarks>
        Public Function UpdateBy日付変更時刻(ByVal 日付変更時刻 As String, ByVal updateDatas As List(Of CommonClassLib.Types.Db.FieldValueType)) As Integer

            Dim listParam As List(Of Types.Db.KeyParamType) = New List(Of Types.Db.KeyParamType)()

            ' The key marker is numbered after the SET markers; with two fields to set it becomes
            ' :parameter2.
            listParam.Add(New Types.Db.KeyParamType(Types.Db.Tables.PostgreSQL.システム情報マスターTableFieldsType.日付変更時刻, CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._EQUAL, 日付変更時刻))

            ' Returns the number of changed rows from the accessor, or -1 on failure.
            Return Update(listParam, updateDatas)

        End Function

#End Region

#Region "テーブル操作(delete)"

        ''' <summary>
        ''' 該当するデータを削除します.
        ''' </summary>
        ''' <param name="日付変更時刻"></param>
        ''' <returns>削除されたレコードの数を返します. 失敗した場合は, -1が返されます.</returns>
        ''' <remarks></remarks>
        Public Function DeleteByKey(ByVal 日付変更時刻 As String) As Integer

            Dim listParam As List(Of Types.Db.KeyParamType) = New List(Of Types.Db.KeyParamType)()

            ' The same single EQUAL key as the select, so only rows with this exact value are
            ' removed.
            listParam.Add(New Types.Db.KeyParamType(Types.Db.Tables.PostgreSQL.システム情報マスターTableFieldsType.日付変更時刻, Types.Db.KeyParamType.ConditionPatterns._EQUAL, 日付変更時刻))

            ' Returns the number of deleted rows from the accessor, or -1 on failure.
            Return Delete(listParam)

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Each システム情報マスターTableAccessor creates its own instance.
    ''' </summary>
    Friend Class システム情報マスターDataSetControler
        Inherits DataSetControler(Of Types.Db.Tables.PostgreSQL.システム情報マスターTableDataSetType)

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend Sub New()
        End Sub

    End Class

End Namespace
