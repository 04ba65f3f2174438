' Define the database access contract: opening and closing a connection, running SQL queries that
' return rows or commands that return an integer, each with optional parameters, and obtaining
' transaction control.
Imports CommonClassLib.Types.Db
Imports System.Data

Namespace Accessor.Db
    Public Interface IDbAccessor
        Sub Connect()
        Sub Disconnect()

        Function SelectBySql(ByVal sql As String) As DataRowCollection
        Function SelectBySql(ByVal sql As String, ByVal parameters As List(Of FieldValueType)) As DataRowCollection
        Function ExcuteSql(ByVal sql As String) As Integer
        Function ExcuteSql(ByVal sql As String, ByVal parameters As List(Of FieldValueType)) As Integer


        Function Transaction() As IDbTransactionControl
        ''' <summary>
        ''' Brackets escape the keyword GetType so it can be declared here.
        ''' </summary>
        Function [GetType]() As Type
    End Interface


    Public Interface IDbTransactionControl
        Sub Begin()
        Sub Begin(ByVal level As IsolationLevel)
        Sub Commit()
        Sub Rollback()
        Function HaveBegun() As Boolean
    End Interface
End Namespace
