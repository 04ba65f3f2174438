' Binds the shared table accessor to PostgreSQL by requiring a PostgreSQLDbAccessor and fixing the
' placeholder to ':', so every key and value is written as a numbered :parameterN marker.
Namespace Accessor.Db.Tables.PostgreSQL

    Public MustInherit Class PostgreSQLDbTableAccessor(Of T As {CommonClassLib.Types.Db.Tables.ITableDataSet})
        Inherits DbTableAccessor(Of T)

        Private Const PLACE_HOLDER As String = ":"


        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="accessor"></param>
        ''' <remarks></remarks>
        Protected Sub New(accessor As PostgreSQLDbAccessor, controler As IDataSetControler(Of T), tableName As String)
            MyBase.New(accessor, controler, tableName, PLACE_HOLDER)
        End Sub


    End Class

End Namespace
