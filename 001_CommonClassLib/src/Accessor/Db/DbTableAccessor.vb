' Builds SELECT, INSERT, UPDATE and DELETE statements for one table as text and hands them, with
' their parameter values, to an IDbAccessor. Subclasses give the constructor an accessor, a
' data-set controller, the table name and a placeholder style. Selected rows go from the accessor
' into the controller through setData and are read back with _getData. Key conditions are written
' as AND terms after "WHERE 1=1", and each values list is built in the same order as the markers
' so the accessor can match them. Most methods catch exceptions and report failure as False for
' selects or -1 for insert, update and delete.
Namespace Accessor.Db

    ''' <summary>
    ''' T is the row type held by the controller; Insert(T) relies on its ToFieldsValueList to turn
    ''' one row into field values.
    ''' </summary>
    Public MustInherit Class DbTableAccessor(Of T As {CommonClassLib.Types.Db.Tables.ITableDataSet})

#Region "メンバー定義"

        ''' <summary>
        ''' DBアクセサ
        ''' </summary>
        ''' <remarks></remarks>
        Private accessor As IDbAccessor = Nothing

        ''' <summary>
        ''' DataSetControler
        ''' </summary>
        ''' <remarks></remarks>
        Private controler As IDataSetControler(Of T)

        ''' <summary>
        ''' テーブル名
        ''' </summary>
        ''' <remarks></remarks>
        Private tableName As String = String.Empty

        ''' <summary>
        ''' プレースホルダー
        ''' </summary>
        ''' <remarks></remarks>
        Private placeHolder As String = String.Empty

#End Region


#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New(accessor As IDbAccessor, controler As IDataSetControler(Of T), tableName As String, placeHolder As String)
            ' The accessor runs every statement built here, and its runtime type also decides
            ' whether columns named oid are skipped in insert and update.
            Me.accessor = accessor
            ' The controller holds the selected rows, and each select that reaches setData
            ' replaces them.
            Me.controler = controler
            ' The table name is written into the SQL as given, without quotes, while column names
            ' are always written in double quotes.
            Me.tableName = tableName
            ' The placeholder picks the marker style: ':' or '@' give numbered names such as
            ' :parameter0, '?' gives positional markers, and any other value writes no marker at
            ' all.
            Me.placeHolder = placeHolder
        End Sub

#End Region


#Region "取得したデータの参照"

        ''' <summary>
        ''' 取得したデータの全行を参照します.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function _getData() As List(Of T)
            ' Returns what the controller holds from the last select that reached setData.
            Return controler.getData()
        End Function

        ''' <summary>
        ''' 取得したデータの指定された行を参照します.
        ''' </summary>
        ''' <param name="index"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function _getData(ByVal index As Integer) As T
            ' The index goes straight to the controller, so the controller's range rules apply.
            Return controler.getData(index)
        End Function

#End Region

#Region "テーブル操作(select)"

        ''' <summary>
        ''' 全件取得します
        ''' </summary>
        ''' <remarks></remarks>
        Public Function SelectAll() As Boolean

            Try
                ' The subclass supplies the sort order, and with no keys the resulting statement
                ' reads every row.
                Dim order As List(Of CommonClassLib.Types.Db.OrderParamType) = SetOrderForSelectAll()
                Return [Select](order)

            Catch ex As Exception
                ' Select turns its own errors into False, so this catch covers exceptions from
                ' SetOrderForSelectAll, thrown before Select is reached.
                Return False
            End Try

        End Function

        ''' <summary>
        ''' テーブルの全てのレコードを取得する為のオーダーを設定する
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected MustOverride Function SetOrderForSelectAll() As List(Of CommonClassLib.Types.Db.OrderParamType)

        ''' <summary>
        ''' 該当するキーのレコードをテーブルより取得します.
        ''' </summary>
        ''' <returns>取得の成否を返します.</returns>
        ''' <remarks></remarks>
        Protected Function [Select]() As Boolean

            ' Typed Nothing locals pick the (keys, order) overload; a bare Nothing would also fit
            ' the (String, order) overload and the call would be ambiguous.
            Dim keyParameters As List(Of CommonClassLib.Types.Db.KeyParamType) = Nothing
            Dim orderParameters As List(Of CommonClassLib.Types.Db.OrderParamType) = Nothing

            ' With both lists Nothing the statement is just SELECT * FROM the table, so every row
            ' is read in no set order.
            Return [Select](keyParameters, orderParameters)

        End Function

        ''' <summary>
        ''' 該当するキーのレコードをテーブルより取得します.
        ''' </summary>
        ''' <returns>取得の成否を返します.</returns>
        ''' <remarks></remarks>
        Protected Function [Select](ByVal keyParameters As List(Of CommonClassLib.Types.Db.KeyParamType)) As Boolean

            ' The typed Nothing keeps the call on the (keys, order) overload, so no ORDER BY is
            ' written.
            Dim orderParameters As List(Of CommonClassLib.Types.Db.OrderParamType) = Nothing

            Return [Select](keyParameters, orderParameters)

        End Function

        ''' <summary>
        ''' 該当するキーのレコードをテーブルより取得します.
        ''' </summary>
        ''' <returns>取得の成否を返します.</returns>
        ''' <remarks></remarks>
        Protected Function [Select](whereString As String) As Boolean

            ' The typed Nothing selects the (String, order) overload, which then adds no ORDER BY.
            Dim orderParameters As List(Of CommonClassLib.Types.Db.OrderParamType) = Nothing

            Return [Select](whereString, orderParameters)

        End Function

        ''' <summary>
        ''' テーブルの全てのレコードを取得する為のオーダーを指定して取得する
        ''' </summary>
        ''' <param name="orderParameters"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function [Select](ByVal orderParameters As List(Of CommonClassLib.Types.Db.OrderParamType)) As Boolean

            ' Keys are Nothing, so every row is read, sorted by the given order.
            Dim keyParameters As List(Of CommonClassLib.Types.Db.KeyParamType) = Nothing

            Return [Select](keyParameters, orderParameters)

        End Function

        ''' <summary>
        ''' overload
        ''' </summary>
        ''' <param name="keyParameters">キー指定. null可</param>
        ''' <param name="orderParameters">ソート順. null可</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function [Select](ByVal keyParameters As List(Of CommonClassLib.Types.Db.KeyParamType), ByVal orderParameters As List(Of CommonClassLib.Types.Db.OrderParamType)) As Boolean

            ' Builds the statement in three steps: WHERE, then ORDER BY, then the values list. It
            ' then runs it with _SelectBySql. Any exception, from building or from the accessor,
            ' is written to the debug output and gives False.
            Try

                Dim sql As New System.Text.StringBuilder

                sql.Append("SELECT *")
                ' No WHERE follows unless keys are given, so a Nothing key list reads the whole
                ' table.
                sql.AppendFormat(" FROM {0}", tableName)

                'FROM節
                'WHERE節（キー指定が無い場合、FROM節だけの構文となり全件取得）
                If Not keyParameters Is Nothing Then

                    ' The always-true 1=1 lets every key term start with AND. An empty key list,
                    ' unlike Nothing, keeps only this term and so still matches every row.
                    sql.Append(" WHERE 1=1")

                    Dim keyParams As CommonClassLib.Types.Db.KeyParamType() = keyParameters.ToArray()

                    ' index is the key's position in the list and becomes the marker number, so
                    ' keys that write no marker still use up a number.
                    For index As Integer = 0 To keyParams.Length - 1

                        Dim param As CommonClassLib.Types.Db.KeyParamType = keyParams(index)

                        If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._IN Then

                            ' The IN value is written straight into the parentheses as text, so it
                            ' must already be a complete SQL list; no marker is written for it.
                            sql.AppendFormat(" AND ""{0}"" in ({1})", param.keyField.Name, param.value)

                        ElseIf param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNULL Then

                            ' IS NULL and IS NOT NULL carry no value, so neither writes a marker.
                            sql.AppendFormat(" AND ""{0}"" is NULL", param.keyField.Name)

                        ElseIf param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNOTNULL Then

                            sql.AppendFormat(" AND ""{0}"" is not NULL", param.keyField.Name)

                        Else

                            ' The remaining patterns share one template, and the matching If sets
                            ' the operator text placed between the column and the marker.
                            Dim condition As String = " "

                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._EQUAL Then
                                condition = " = "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._IS Then
                                ' IS here compares the column with a bound value, unlike the
                                ' ISNULL pattern, which writes NULL into the text itself.
                                condition = " IS "
                            End If

                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._NOT_EQUAL Then
                                ' The extra space only widens the gap in the text and does not
                                ' change the SQL.
                                condition = "  <> "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._LIKE Then
                                ' LIKE takes its pattern, wildcards included, from the bound
                                ' value.
                                condition = " LIKE "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._LESS Then
                                condition = " < "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._LESS_AND_EQUAL Then
                                condition = " <= "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._MORE Then
                                condition = " > "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._MORE_AND_EQUAL Then
                                condition = " >= "
                            End If

                            ' Example with ':' and keys A EQUAL, B ISNULL, C MORE: the terms are
                            ' AND "A" = :parameter0, AND "B" is NULL and AND "C" > :parameter2,
                            ' because C is the third key.
                            Select Case placeHolder
                                Case ":", "@"

                                    sql.AppendFormat(" AND ""{0}"" {1} {2}parameter{3}", param.keyField.Name, condition, placeHolder, index)

                                Case "?"

                                    ' '?' markers carry no number, so the accessor can only match
                                    ' values by their order in the list.
                                    sql.AppendFormat(" AND ""{0}"" {1} ?", param.keyField.Name, condition)

                                Case Else

                            End Select

                        End If


                    Next

                End If

                'ORDER BY節（ソート順指定が無い場合、ORDER BY節無しの構文となり未定義順で取得）
                If Not orderParameters Is Nothing Then

                    ' Each order entry adds one double-quoted column, and the list order is the
                    ' sort priority.
                    sql.Append(" ORDER BY")

                    ' addedCount puts a comma before every entry but the first.
                    Dim addedCount As Integer = 0

                    For Each param As CommonClassLib.Types.Db.OrderParamType In orderParameters

                        If addedCount > 0 Then
                            sql.Append(" ,")
                        End If

                        ' Any pattern other than _ASC is written as DESC.
                        If param.orderPattern = CommonClassLib.Types.Db.OrderParamType.OrderPatterns._ASC Then
                            sql.AppendFormat(" ""{0}"" ASC", param.orderField.Name)

                        Else
                            sql.AppendFormat(" ""{0}"" DESC", param.orderField.Name)

                        End If

                        addedCount = addedCount + 1

                    Next

                End If


                'クエリーパラメータの設定
                Dim paramList As New List(Of CommonClassLib.Types.Db.FieldValueType)

                ' One value is added per key, in key order, so each value's list position equals
                ' the number in its marker name. Positional markers take values only for the keys
                ' that wrote one.
                If Not keyParameters Is Nothing Then

                    For Each param As CommonClassLib.Types.Db.KeyParamType In keyParameters

                        ' IN, IS NULL and IS NOT NULL write no marker, so positional markers take no value for them.
                        If placeHolder = "?" AndAlso (param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._IN OrElse param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNULL OrElse param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNOTNULL) Then
                            Continue For
                        End If

                        ' With ':' or '@', IN and null-check keys also add a value so positions
                        ' stay aligned: in the example above the list is A, B, C, and B's entry at
                        ' position 1 is matched by no marker.
                        paramList.Add(New CommonClassLib.Types.Db.FieldValueType(param.keyField, param.value))

                    Next

                End If


                ' The rows the accessor returns replace the controller's data; if the accessor
                ' throws, setData is not reached and the earlier rows stay.
                _SelectBySql(sql.ToString(), paramList)


                ' True means the statement ran; it says nothing about how many rows came back.
                Return True

            Catch ex As Exception

                ' Only this overload writes the message to the debug output; the other select
                ' paths return False silently.
                Debug.Write(ex.Message + vbCrLf)
                Return False

            End Try

        End Function

        ''' <summary>
        ''' 該当するキーのレコードをテーブルより取得します.
        ''' </summary>
        ''' <returns>取得の成否を返します.</returns>
        ''' <remarks></remarks>
        Protected Function [Select](ByVal whereString As String, ByVal orderParameters As List(Of CommonClassLib.Types.Db.OrderParamType)) As Boolean

            ' Appends the where text as given after WHERE and runs the statement with no parameter
            ' values, so any values must already be written into the text.
            Try

                Dim sql As New System.Text.StringBuilder

                sql.Append("SELECT *")
                sql.AppendFormat(" FROM {0}", tableName)

                'WHERE節（キー指定が無い場合、WHERE節無しの構文となり全件取得）
                If Not whereString Is Nothing Then


                    sql.AppendFormat(" WHERE {0}", whereString)

                End If


                'ORDER BY節（ソート順指定が無い場合、ORDER BY節無しの構文となり未定義順で取得）
                If Not orderParameters Is Nothing Then

                    ' The ORDER BY part is built the same way as in the key-based overload, with a
                    ' comma before every entry but the first.
                    sql.Append(" ORDER BY")

                    Dim addedCount As Integer = 0

                    For Each param As CommonClassLib.Types.Db.OrderParamType In orderParameters

                        If addedCount > 0 Then
                            sql.Append(" ,")
                        End If

                        If param.orderPattern = CommonClassLib.Types.Db.OrderParamType.OrderPatterns._ASC Then
                            sql.AppendFormat(" ""{0}"" ASC", param.orderField.Name)

                        Else
                            sql.AppendFormat(" ""{0}"" DESC", param.orderField.Name)

                        End If

                        addedCount = addedCount + 1

                    Next

                End If


                'クエリーパラメータの設定
                _SelectBySql(sql.ToString())


                ' True once the statement ran and its rows were handed to the controller.
                Return True

            Catch ex As Exception

                Return False

            End Try

        End Function

        ''' <summary>
        ''' 種々の条件が既に設定されたSQLによりデータを取得します.
        ''' </summary>
        ''' <param name="sql"></param>
        ''' <remarks></remarks>
        Private Sub _SelectBySql(ByVal sql As String)

            ' Runs the finished text without values and stores the result in the controller.
            Me.controler.setData(accessor.SelectBySql(sql))

        End Sub

        ''' <summary>
        ''' 種々の条件が既に設定されたSQLによりデータを取得します.
        ''' </summary>
        ''' <param name="sql"></param>
        ''' <remarks></remarks>
        Private Sub _SelectBySql(ByVal sql As String, ByVal parameters As List(Of CommonClassLib.Types.Db.FieldValueType))

            ' Passes the values list along with the text; matching values to markers is left to
            ' the accessor.
            Me.controler.setData(accessor.SelectBySql(sql, parameters))

        End Sub

#End Region

#Region "テーブル操作(insert)"

        ''' <summary>
        ''' データセットオプジェクトとして渡される型のレコードをテーブルへ追加します.
        ''' </summary>
        ''' <returns>レコードの追加数を返します. 失敗した場合は, -1が返されます.</returns>
        ''' <remarks></remarks>
        Public Function Insert(ByVal insertFields As T) As Integer
            ' There is no Try here, so an exception from ToFieldsValueList, for example on a
            ' Nothing row, reaches the caller instead of becoming -1.
            Return Me.Insert(insertFields.ToFieldsValueList())
        End Function

        ''' <summary>
        ''' レコードをテーブルへ追加します.
        ''' </summary>
        ''' <returns>レコードの追加数を返します. 失敗した場合は, -1が返されます.</returns>
        ''' <remarks></remarks>
        Protected Function Insert(ByVal insertFields As List(Of CommonClassLib.Types.Db.FieldValueType)) As Integer

            ' Writes the column list and the VALUES list in two passes over insertFields, applying
            ' the same oid skip to both so columns and markers stay paired. It then runs the
            ' statement with insertFields itself.
            Try

                Dim sql As New System.Text.StringBuilder

                sql.AppendFormat("INSERT INTO {0}", tableName)
                sql.Append("(")

                If Not insertFields Is Nothing Then
                    Dim addedCount As Integer = 0

                    ' The oid check compares the accessor's exact runtime type, so a type derived
                    ' from PostgreSQLDbAccessor does not trigger the skip.
                    For Each param As CommonClassLib.Types.Db.FieldValueType In insertFields

                        'PostgreSQLのOIDカラムは無視する為のスキップ処理
                        If (accessor.GetType.Equals(GetType(PostgreSQLDbAccessor)) AndAlso param.field.Name.Equals("oid")) Then
                            Continue For
                        End If

                        ' addedCount counts only written columns, so a skipped oid leaves no stray
                        ' comma.
                        If addedCount > 0 Then
                            sql.Append(" ,")
                        End If

                        sql.AppendFormat(" ""{0}""", param.field.Name)
                        addedCount = addedCount + 1

                    Next
                End If

                sql.Append(")")

                sql.Append(" VALUES ")
                sql.Append("(")

                If Not insertFields Is Nothing Then
                    ' index counts written markers to place the commas, while loopCount is the
                    ' field's position in insertFields.
                    Dim index As Integer = 0
                    Dim params As CommonClassLib.Types.Db.FieldValueType() = insertFields.ToArray()

                    For loopCount As Integer = 0 To params.Length - 1

                        Dim param = params(loopCount)

                        'PostgreSQLのOIDカラムは無視する為のスキップ処理
                        If (accessor.GetType.Equals(GetType(PostgreSQLDbAccessor)) AndAlso param.field.Name.Equals("oid")) Then
                            Continue For
                        End If

                        If index > 0 Then
                            sql.Append(" ,")
                        End If

                        Select Case placeHolder
                            Case ":", "@"

                                ' Named markers take loopCount, the position in insertFields with
                                ' skipped oid entries counted too, so each number equals the index
                                ' of its value in the list passed on. For example, with oid first
                                ' and then name, name gets :parameter1.
                                sql.AppendFormat(" {1}parameter{2}", param.field.Name, placeHolder, loopCount)
                            Case "?"

                                sql.Append(" ?")

                            Case Else

                        End Select

                        index = index + 1

                    Next

                End If

                sql.Append(")")

                ' The full insertFields list is passed, oid entries included.
                Return _ExecuteBySql(sql.ToString(), insertFields)

            Catch ex As Exception

                ' -1 marks failure; otherwise the accessor's result is returned as it is.
                Return -1

            End Try

        End Function

#End Region


#Region "テーブル操作(update)"

        ''' <summary>
        ''' レコードを更新します.
        ''' </summary>
        ''' <param name="keyParameters"></param>
        ''' <param name="updateFields"></param>
        ''' <returns>変更されたレコード数を返します. 失敗した場合は, -1が返されます.</returns>
        ''' <remarks></remarks>
        Protected Function Update(ByVal keyParameters As List(Of CommonClassLib.Types.Db.KeyParamType), ByVal updateFields As List(Of CommonClassLib.Types.Db.FieldValueType)) As Integer

            ' Writes the SET terms, then key terms numbered after them, then a values list in the
            ' same order, and runs the statement; any exception gives -1.
            Try

                Dim sql As New System.Text.StringBuilder

                sql.AppendFormat("UPDATE {0}", tableName)
                sql.Append(" SET ")

                ' loopCount counts written SET terms and later serves as the offset for key marker
                ' numbers.
                Dim loopCount As Integer = 0

                If Not updateFields Is Nothing Then
                    For Each param As CommonClassLib.Types.Db.FieldValueType In updateFields

                        'PostgreSQLのOIDカラムは無視する為のスキップ処理
                        If (accessor.GetType.Equals(GetType(PostgreSQLDbAccessor)) AndAlso param.field.Name.Equals("oid")) Then
                            Continue For
                        End If

                        If loopCount > 0 Then
                            sql.Append(" ,")
                        End If

                        Select Case placeHolder
                            Case ":", "@"

                                ' SET markers are numbered from 0 in written order with oid not
                                ' counted, e.g. :parameter0 and :parameter1 for two fields.
                                sql.AppendFormat(" ""{0}"" = {1}parameter{2} ", param.field.Name, placeHolder, loopCount)
                            Case "?"

                                sql.AppendFormat(" ""{0}"" = ?", param.field.Name)

                            Case Else

                        End Select

                        loopCount = loopCount + 1

                    Next

                End If


                'WHERE節（キー指定が無い場合、WHERE節無しの構文となり全件更新）
                If Not keyParameters Is Nothing Then

                    ' An empty key list keeps only 1=1, and Nothing writes no WHERE at all; in
                    ' both cases every row is updated.
                    sql.Append(" WHERE 1=1")

                    Dim keyParams As CommonClassLib.Types.Db.KeyParamType() = keyParameters.ToArray()

                    Dim index As Integer = 0

                    ' index reuses the variable declared above and counts every key, including
                    ' keys that write no marker.
                    For index = 0 To keyParams.Length - 1

                        Dim param As CommonClassLib.Types.Db.KeyParamType = keyParams(index)

                        If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._IN Then

                            sql.AppendFormat(" AND ""{0}"" in ({1})", param.keyField.Name, param.value)

                        ElseIf param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNULL Then

                            sql.AppendFormat(" AND ""{0}"" is NULL", param.keyField.Name)

                        ElseIf param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNOTNULL Then

                            sql.AppendFormat(" AND ""{0}"" is not NULL", param.keyField.Name)

                        Else

                            Dim condition As String = " "

                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._EQUAL Then
                                condition = " = "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._IS Then
                                condition = " IS "
                            End If

                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._NOT_EQUAL Then
                                condition = "  <> "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._LIKE Then
                                condition = " LIKE "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._LESS Then
                                condition = " < "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._LESS_AND_EQUAL Then
                                condition = " <= "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._MORE Then
                                condition = " > "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._MORE_AND_EQUAL Then
                                condition = " >= "
                            End If

                            Select Case placeHolder
                                Case ":", "@"

                                    ' Key numbers continue after the SET markers. With two SET
                                    ' terms the first key is :parameter2, and with an oid skipped
                                    ' from three fields it is still :parameter2.
                                    sql.AppendFormat(" AND ""{0}"" {1} {2}parameter{3}", param.keyField.Name, condition, placeHolder, index + loopCount)

                                Case "?"

                                    sql.AppendFormat(" AND ""{0}"" {1} ?", param.keyField.Name, condition)

                                Case Else

                            End Select

                        End If

                    Next

                End If

                'クエリーパラメータの設定
                Dim paramList As New List(Of CommonClassLib.Types.Db.FieldValueType)

                ' Values go in SET order first, then in key order, skipping oid exactly as the SET
                ' loop does. That way each list position equals its marker number, and positional
                ' markers get the values of the keys that wrote one.
                If Not updateFields Is Nothing Then

                    For Each f As CommonClassLib.Types.Db.FieldValueType In updateFields

                        'PostgreSQLのOIDカラムは無視する為のスキップ処理
                        If (accessor.GetType.Equals(GetType(PostgreSQLDbAccessor)) AndAlso f.field.Name.Equals("oid")) Then
                            Continue For
                        End If

                        paramList.Add(f)

                    Next

                End If

                If Not keyParameters Is Nothing Then

                    For Each param As CommonClassLib.Types.Db.KeyParamType In keyParameters

                        ' IN, IS NULL and IS NOT NULL write no marker, so positional markers take no value for them.
                        If placeHolder = "?" AndAlso (param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._IN OrElse param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNULL OrElse param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNOTNULL) Then
                            Continue For
                        End If

                        ' Key values follow the SET values, matching the numbering index +
                        ' loopCount used in the WHERE part.
                        paramList.Add(New CommonClassLib.Types.Db.FieldValueType(param.keyField, param.value))

                    Next

                End If

                Return _ExecuteBySql(sql.ToString(), paramList)

            Catch ex As Exception

                Return -1

            End Try

        End Function

#End Region

#Region "テーブル操作(delete)"

        ''' <summary>
        ''' レコードを削除します.
        ''' </summary>
        ''' <returns>削除されたレコードの数を返します. 失敗した場合は, -1が返されます.</returns>
        ''' <remarks></remarks>
        Public Function DeleteAll() As Integer
            ' Passes no keys, so the statement has no WHERE and removes every row of the table.
            Return Delete()
        End Function

        ''' <summary>
        ''' レコードを削除します.
        ''' </summary>
        ''' <returns>削除されたレコードの数を返します. 失敗した場合は, -1が返されます.</returns>
        ''' <remarks></remarks>
        Protected Function [Delete]() As Integer
            ' A typed Nothing picks the key-list overload; a bare Nothing would be ambiguous with
            ' the String overload.
            Dim keyparameters As List(Of CommonClassLib.Types.Db.KeyParamType) = Nothing
            Return [Delete](keyparameters)
        End Function

        ''' <summary>
        ''' レコードを削除します.
        ''' </summary>
        ''' <param name="keyParameters"></param>
        ''' <returns>削除されたレコードの数を返します. 失敗した場合は, -1が返されます.</returns>
        ''' <remarks></remarks>
        Protected Function [Delete](ByVal keyParameters As List(Of CommonClassLib.Types.Db.KeyParamType)) As Integer

            ' Builds the WHERE part the same way as Select, numbering markers by key position,
            ' then a values list in key order, and runs the statement; any exception gives -1.
            Try

                Dim sql As New System.Text.StringBuilder

                sql.AppendFormat("DELETE FROM {0}", tableName)

                'WHERE節（キー指定が無い場合、WHERE節無しの構文となりテーブルのデータを全行削除）
                If Not keyParameters Is Nothing Then

                    ' An empty key list keeps only 1=1 and so deletes every row, just as Nothing
                    ' does.
                    sql.Append(" WHERE 1=1")

                    Dim keyParams As CommonClassLib.Types.Db.KeyParamType() = keyParameters.ToArray()

                    For index As Integer = 0 To keyParams.Length - 1

                        Dim param As CommonClassLib.Types.Db.KeyParamType = keyParams(index)

                        If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._IN Then

                            ' The IN value is written into the text unchanged, as in Select.
                            sql.AppendFormat(" AND ""{0}"" in ({1})", param.keyField.Name, param.value)

                        ElseIf param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNULL Then

                            sql.AppendFormat(" AND ""{0}"" is NULL", param.keyField.Name)

                        ElseIf param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNOTNULL Then

                            sql.AppendFormat(" AND ""{0}"" is not NULL", param.keyField.Name)

                        Else

                            Dim condition As String = " "

                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._EQUAL Then
                                condition = " = "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._IS Then
                                condition = " IS "
                            End If

                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._NOT_EQUAL Then
                                condition = "  <> "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._LIKE Then
                                condition = " LIKE "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._LESS Then
                                condition = " < "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._LESS_AND_EQUAL Then
                                condition = " <= "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._MORE Then
                                condition = " > "
                            End If
                            If param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._MORE_AND_EQUAL Then
                                condition = " >= "
                            End If

                            Select Case placeHolder
                                Case ":", "@"

                                    ' Marker numbers follow key positions: keys A EQUAL and B LESS
                                    ' give :parameter0 and :parameter1.
                                    sql.AppendFormat(" AND ""{0}"" {1} {2}parameter{3}", param.keyField.Name, condition, placeHolder, index)

                                Case "?"

                                    sql.AppendFormat(" AND ""{0}"" {1} ?", param.keyField.Name, condition)

                                Case Else

                            End Select

                        End If

                    Next


                End If


                'クエリーパラメータの設定
                Dim paramList As New List(Of CommonClassLib.Types.Db.FieldValueType)

                ' Values are added in key order so they line up with the marker numbers above, or,
                ' for positional markers, with the markers written.
                If Not keyParameters Is Nothing Then

                    For Each param As CommonClassLib.Types.Db.KeyParamType In keyParameters

                        ' IN, IS NULL and IS NOT NULL write no marker, so positional markers take no value for them.
                        If placeHolder = "?" AndAlso (param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._IN OrElse param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNULL OrElse param.conditionPattern = CommonClassLib.Types.Db.KeyParamType.ConditionPatterns._ISNOTNULL) Then
                            Continue For
                        End If

                        paramList.Add(New CommonClassLib.Types.Db.FieldValueType(param.keyField, param.value))

                    Next

                End If

                ' The returned count comes from the accessor's ExcuteSql unchanged.
                Return _ExecuteBySql(sql.ToString(), paramList)

            Catch ex As Exception

                Return -1

            End Try

        End Function

        ''' <summary>
        ''' レコードを削除します.
        ''' </summary>
        ''' <param name="whereString">削除条件</param>
        ''' <returns>削除されたレコードの数を返します. 失敗した場合は, -1が返されます.</returns>
        ''' <remarks></remarks>
        Protected Function [Delete](ByVal whereString As String) As Integer

            ' Appends the where text as given and runs the statement with no values; Nothing
            ' leaves out WHERE and deletes every row.
            Try

                Dim sql As New System.Text.StringBuilder

                sql.AppendFormat("DELETE FROM {0}", tableName)

                'WHERE節（キー指定が無い場合、WHERE節無しの構文となりテーブルのデータを全行削除）
                If Not whereString Is Nothing Then

                    sql.AppendFormat(" WHERE {0}", whereString)

                End If

                Return _ExecuteBySql(sql.ToString())

            Catch ex As Exception

                Return -1

            End Try

        End Function

        ''' <summary>
        ''' 種々の条件が既に設定されたSQLによりデータを更新します.
        ''' </summary>
        ''' <param name="sql"></param>
        ''' <remarks></remarks>
        Private Function _ExecuteBySql(ByVal sql As String) As Integer

            ' Runs text that needs no parameter values and returns the accessor's result as it is.
            Return accessor.ExcuteSql(sql)

        End Function

        ''' <summary>
        ''' 種々の条件が既に設定されたSQLによりデータを更新します.
        ''' </summary>
        ''' <param name="sql"></param>
        ''' <remarks></remarks>
        Private Function _ExecuteBySql(ByVal sql As String, ByVal parameters As List(Of CommonClassLib.Types.Db.FieldValueType)) As Integer

            ' Values go to the accessor in list order, which the builders above keep equal to the
            ' marker order.
            Return accessor.ExcuteSql(sql, parameters)

        End Function

#End Region


    End Class

End Namespace
