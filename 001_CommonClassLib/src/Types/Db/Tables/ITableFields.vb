Namespace Types.Db.Tables
    ''' <summary>
    ''' テーブルの項目タイプ定義(各TableFieldsTypeクラス)のインタフェース
    ''' </summary>
    Public Interface ITableFields
    End Interface

End Namespace
