Namespace Accessor.Db
''' <summary>
''' DataSet制御クラスのインタフェース
''' </summary>
Public Interface IDataSetControler(Of T)

  ''' <summary>
  ''' データセットをクリアする
  ''' </summary>
  ''' <remarks></remarks>
  Sub clear()


  ''' <summary>
  ''' データを設定する
  ''' </summary>
  ''' <param name="datas"></param>
  ''' <remarks></remarks>
  Sub setData(ByVal datas As DataRowCollection)


  ''' <summary>
  ''' すべてのデータを取得する
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function getData() As List(Of T)

  ''' <summary>
  ''' インデックスに該当する要素を取得する
  ''' </summary>
  ''' <param name="index"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Function getData(ByVal index As Integer) As T

End Interface
End Namespace
