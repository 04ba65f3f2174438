Namespace Accessor.Db

    ''' <summary>
    ''' DataSet制御クラス
    ''' </summary>
    Public MustInherit Class DataSetControler(Of T As {CommonClassLib.Types.Db.Tables.ITableDataSet, New})
        Implements IDataSetControler(Of T)

        ''' <summary>
        ''' 取得したデータ
        ''' </summary>
        Private datas As New List(Of T)

        ''' <summary>
        ''' データセットをクリアする
        ''' </summary>
        Public Sub clear() Implements IDataSetControler(Of T).clear
            datas.Clear()
        End Sub

        ''' <summary>
        ''' データを設定する(1行につき1件のTを作成する)
        ''' </summary>
        Public Sub setData(ByVal rows As DataRowCollection) Implements IDataSetControler(Of T).setData
            ' Clearing first makes every call replace the held rows rather than add to them, so an
            ' empty collection leaves the list empty.
            clear()
            For Each row As DataRow In rows
                ' The New constraint lets one fresh T be built for each row, and each row fills
                ' its own object through SetValue.
                Dim data As New T
                data.SetValue(row)
                datas.Add(data)
            Next
        End Sub

        ''' <summary>
        ''' すべてのデータを取得する
        ''' </summary>
        Public Function getData() As List(Of T) Implements IDataSetControler(Of T).getData
            ' The internal list itself is returned, so a caller holding it sees later clear or
            ' setData calls empty or refill it.
            Return datas
        End Function

        ''' <summary>
        ''' インデックスに該当する要素を取得する
        ''' </summary>
        Public Function getData(ByVal index As Integer) As T Implements IDataSetControler(Of T).getData
            ' The index must lie from 0 to the row count minus one, or List throws
            ' ArgumentOutOfRangeException.
            Return datas(index)
        End Function

    End Class

End Namespace
