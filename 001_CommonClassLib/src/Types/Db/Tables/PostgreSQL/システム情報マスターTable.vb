' Typed row and column descriptors for the system information master table, which has one
' character column holding the date-change time.
Imports CommonClassLib.Types.Db
Namespace Types.Db.Tables.PostgreSQL
''' <summary>
'''システム情報マスターTableの型定義
''' </summary>
Public Class システム情報マスターTableDataSetType : Inherits CommonClassLib.Types.Db.[DataSet]

#Region "Public Field"
    Public 日付変更時刻 As String '!< 日付変更時刻
#End Region

#Region "Sub New"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal 日付変更時刻 As String)
        Me.New()
        Me.日付変更時刻 = 日付変更時刻
    End Sub
#End Region

#Region "Override Method"

    ''' <summary>
    ''' データオブジェクト設定情報のセット
    ''' </summary>
    ''' <param name="valueSet">設定情報</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetValue(ByVal valueSet As DataRow)
        ' The descriptor's _CHARACTER kind makes base GetValue return a String or Nothing, so this
        ' DirectCast matches the type; a null column leaves the field Nothing.
        Me.日付変更時刻 = DirectCast(MyBase.GetValue(valueSet, システム情報マスターTableFieldsType.日付変更時刻), String)

    End Sub

    ''' <summary>
    ''' オブジェクトのリスト化
    ''' </summary>
    ''' <returns>リスト化オブジェクト</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToFieldsValueList() As System.Collections.Generic.List(Of FieldValueType)
        Dim ret As New List(Of FieldValueType)
        With ret
            ' Output order follows the Add sequence; with one column, the list always has exactly
            ' one entry.
            .Add(New FieldValueType(システム情報マスターTableFieldsType.日付変更時刻, Me.日付変更時刻))

        End With
        Return ret
    End Function
#End Region

End Class

''' <summary>
'''システム情報マスターTableの項目タイプ定義
''' </summary>
Public Class システム情報マスターTableFieldsType : Implements ITableFields

    ''' <summary>
    ''' A shared descriptor reused by every row: column name, character kind, not-null False,
    ''' primary key False, and a comment.
    ''' </summary>
    Public Shared ReadOnly 日付変更時刻 As New FieldType("日付変更時刻", FieldType.fieldTypes._CHARACTER, False, False _
            , "日付変更時刻")

End Class
End Namespace
