' Table records load from a DataRow and export field-value lists.
Namespace Types.Db.Tables
    Public Interface ITableDataSet
        Sub SetValue(ByVal valueSet As DataRow)
        Function ToFieldsValueList() As List(Of FieldValueType)
    End Interface

End Namespace
