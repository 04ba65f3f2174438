' Provides the building blocks for typed table rows: a column descriptor, a field-value pair, and
' filter and sort descriptors. The abstract DataSet base makes each row type fill itself from a
' DataRow and export its columns as a FieldValueType list. Subclasses call the protected GetValue
' with one of their FieldType descriptors. It reads that column and converts it to the CLR type
' chosen by the descriptor's kind, with database nulls returned as Nothing.
Namespace Types.Db
''' <summary>
''' データオブジェクト型のスーパークラス定義
''' </summary>
Public MustInherit Class [DataSet] : Implements Tables.ITableDataSet

#Region "Method"
    ''' <summary>
    ''' データセット取得の抽象メソッド
    ''' </summary>
    ''' <param name="valueSet">取得データ値</param>
    ''' <remarks></remarks>
    Public MustOverride Sub SetValue(ByVal valueSet As DataRow) Implements Tables.ITableDataSet.SetValue

    ''' <summary>
    ''' オブジェクトのリスト化
    ''' </summary>
    ''' <returns>リスト化オブジェクト</returns>
    ''' <remarks></remarks> 
    Public MustOverride Function ToFieldsValueList() As List(Of FieldValueType) Implements Tables.ITableDataSet.ToFieldsValueList

#End Region

#Region "Protected Method"
    ''' <summary>
    ''' データオブジェクト設定情報のセット
    ''' </summary>
    ''' <param name="valueSet">設定情報</param>
    ''' <param name="valueField">項目情報</param>
    ''' <returns>項目に対応するオブジェクト値</returns>
    ''' <remarks></remarks>
    Protected Function GetValue(ByVal valueSet As DataRow, ByVal valueField As FieldType) As Object
        ' Looks the column up by valueField.Name and returns either Nothing for DBNull or a boxed
        ' value typed by valueField.Types; a name the row lacks makes the lookup throw.
        Dim ret As Object
#Disable Warning BC42016 ' 暗黙的な型変換 object から string への変換です。
        If valueField.Types = FieldType.fieldTypes._CHARACTER Then
            Dim stringValue As String = Nothing
            ' CType to String turns a non-string column value into its string form instead of
            ' failing.
            If Not valueSet.IsNull(valueField.Name) Then stringValue = CType(valueSet.Item(valueField.Name), String)
            ret = stringValue
        ElseIf valueField.Types = FieldType.fieldTypes._INTEGER Then
#Enable Warning BC42016 ' 暗黙的な型変換 object から string への変換です。
            Dim integerValue As Nullable(Of Integer) = Nothing
            ' Numeric kinds pass through Decimal first and then narrow. CInt and CLng round half
            ' to even, so 2.5 becomes 2 and 3.5 becomes 4; values out of range throw
            ' OverflowException.
            If Not valueSet.IsNull(valueField.Name) Then integerValue = CInt(CDec(valueSet.Item(valueField.Name)))
            ret = integerValue
        ElseIf valueField.Types = FieldType.fieldTypes._BIG_INTEGER Then
            Dim bigIntegerValue As Nullable(Of Long) = Nothing
            If Not valueSet.IsNull(valueField.Name) Then bigIntegerValue = CLng(CDec(valueSet.Item(valueField.Name)))
            ret = bigIntegerValue
        ElseIf valueField.Types = FieldType.fieldTypes._DOUBLE Then
            Dim doubleValue As Nullable(Of Double) = Nothing
            ' Going through Decimal means NaN, infinity or values beyond Decimal's range throw
            ' before reaching Double.
            If Not valueSet.IsNull(valueField.Name) Then doubleValue = CDbl(CDec(valueSet.Item(valueField.Name)))
            ret = doubleValue
        ElseIf valueField.Types = FieldType.fieldTypes._DECIMAL Then
            Dim decimalValue As Nullable(Of Decimal) = Nothing
            If Not valueSet.IsNull(valueField.Name) Then decimalValue = CDec(valueSet.Item(valueField.Name))
            ret = decimalValue
        ElseIf valueField.Types = FieldType.fieldTypes._DATE Then
            Dim dateValue As Nullable(Of Date) = Nothing
            ' Date and timestamp kinds are converted the same way and both yield Nullable(Of
            ' Date).
            If Not valueSet.IsNull(valueField.Name) Then dateValue = CType(valueSet.Item(valueField.Name), Date)
            ret = dateValue
        ElseIf valueField.Types = FieldType.fieldTypes._TIMESTAMP Then
            Dim timeStampValue As Nullable(Of Date) = Nothing
            If Not valueSet.IsNull(valueField.Name) Then timeStampValue = CType(valueSet.Item(valueField.Name), Date)
            ret = timeStampValue
        ElseIf valueField.Types = FieldType.fieldTypes._BOOLEAN Then
            Dim booleanValue As Nullable(Of Boolean) = Nothing
            If Not valueSet.IsNull(valueField.Name) Then booleanValue = CType(valueSet.Item(valueField.Name), Boolean)
            ret = booleanValue
        Else
            ' Reached only for a fieldTypes value outside the eight defined members.
            Throw New Exception
        End If

        ' A Nullable with no value boxes to Nothing, so callers see Nothing for every null column
        ' whatever its kind.
        Return ret
    End Function

#End Region

End Class

''' <summary>
''' Immutable column descriptor: every property is read-only and set once in the constructor, so one
''' shared instance can serve every row.
''' </summary>
Public Class FieldType
    ''' <summary>
    ''' GetValue picks its conversion from this kind; the trailing comments name the matching value
    ''' type.
    ''' </summary>
    Public Enum fieldTypes
        _INTEGER        ' Integer
        _BIG_INTEGER    ' BigInteger
        _DOUBLE         ' Double
        _DECIMAL        ' Decimal
        _CHARACTER      ' Character
        _DATE           ' Date
        _TIMESTAMP      ' Timestamp
        _BOOLEAN        ' Boolean
    End Enum
    Private _Name As String = Nothing
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
    ''' <summary>
    ''' Defaults to _INTEGER, but the constructor always overwrites it.
    ''' </summary>
    Private _Types As fieldTypes = fieldTypes._INTEGER
    Public ReadOnly Property Types() As fieldTypes
        Get
            Return _Types
        End Get
    End Property

    Private _NotNullProperty As Boolean = False
    Public ReadOnly Property NotNullProperty() As Boolean
        Get
            Return _NotNullProperty
        End Get
    End Property

    Private _PrimaryKeyProperty As Boolean = False
    Public ReadOnly Property PrimaryKeyProperty() As Boolean
        Get
            Return _PrimaryKeyProperty
        End Get
    End Property

    Private _Comment As String = Nothing
    Public ReadOnly Property Comment() As String
        Get
            Return _Comment
        End Get
    End Property

    Public Sub New(ByVal Name As String, ByVal Types As fieldTypes, ByVal NotNullProperty As Boolean, ByVal PrimaryKeyProperty As Boolean, ByVal Comment As String)
        _Name = Name
        _Types = Types
        _NotNullProperty = NotNullProperty
        _PrimaryKeyProperty = PrimaryKeyProperty
        _Comment = Comment
    End Sub


End Class

Public Class FieldValueType
    ''' <summary>
    ''' Pairs a descriptor with a value in ToFieldsValueList output; both fields are public and can
    ''' be reassigned.
    ''' </summary>
    Public field As FieldType
    Public value As Object
    Public Sub New(ByVal field As FieldType, ByVal value As Object)
        Me.field = field
        Me.value = value
    End Sub
End Class

''' <summary>
''' オブジェクトのキー情報
''' </summary>
Public Class KeyParamType
    ''' <summary>
    ''' Each member's trailing comment gives the SQL comparison it stands for.
    ''' </summary>
    Public Enum ConditionPatterns
        _EQUAL  '=
        _IS  'IS
        _NOT_EQUAL  '<>
        _LIKE  'LIKE
        _LESS  '<
        _MORE  '>
        _LESS_AND_EQUAL  '<=
        _MORE_AND_EQUAL  '>=
        _IN 'IN
        _ISNULL ' IS NULL
        _ISNOTNULL ' IS NOT NULL
    End Enum
    ''' <summary>
    ''' One filter term: the column, the comparison and the operand.
    ''' </summary>
    Public keyField As FieldType
    Public conditionPattern As ConditionPatterns
    Public value As Object
    Public Sub New(ByVal keyField As FieldType, ByVal conditionPattern As ConditionPatterns, ByVal value As Object)
        Me.keyField = keyField
        Me.conditionPattern = conditionPattern
        Me.value = value
    End Sub
End Class

''' <summary>
''' オブジェクトのソート情報
''' </summary>
Public Class OrderParamType
    Public Enum OrderPatterns
        _ASC  '昇順
        _DESC '降順
    End Enum
    ''' <summary>
    ''' One sort key: the column and the ascending or descending direction.
    ''' </summary>
    Public orderField As FieldType
    Public orderPattern As OrderPatterns
    Public Sub New(ByVal orderField As FieldType, ByVal orderPattern As OrderPatterns)
        Me.orderField = orderField
        Me.orderPattern = orderPattern
    End Sub
End Class

End Namespace
