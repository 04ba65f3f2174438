' Maps five PostgreSQL master tables (訪問ランクマスター, 集計日マスター, 顧客マスター, 顧客ランクマスター and 顧客担当者マスター) onto
' pairs of classes. In each pair, a TableDataSetType class holds one row as public fields, and a
' TableFieldsType class holds one shared FieldType descriptor per column. A row is filled either
' by the full-argument constructor or by SetValue, which reads each column from a DataRow through
' the base GetValue, keyed by the matching descriptor. ToFieldsValueList goes the other way,
' pairing each descriptor with the member's current value. Adding a column to a table therefore
' touches four places: the member, its descriptor, its SetValue line and its list entry.
Option Strict Off
Option Explicit On

Namespace Types.Db.Tables.PostgreSQL
'--------------------------------------------------------------------------------------------------------------
'訪問ランクマスター。
'マスターの内容：訪問ランクマスター
'--------------------------------------------------------------------------------------------------------------
Public Class 訪問ランクマスターTableDataSetType : Inherits DataSet

  ''' <summary>訪問ランクID</summary>
  Public 訪問ランクID As String
  ''' <summary>訪問ランク名</summary>
  Public 訪問ランク名 As String
  ''' <summary>最終更新日時</summary>
  Public 最終更新日時 As Nullable(Of DateTime)
  ''' <summary>最終更新者</summary>
  Public 最終更新者 As Nullable(Of Integer)

  ''' <summary>
  ''' Leaves every member at its default: Nothing for the String and Nullable members. A row built
  ''' this way is meant to be filled afterwards by SetValue or by assigning the fields.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Stores the arguments unchanged, so passing Nothing for 最終更新日時 or 最終更新者 leaves that member
  ''' empty, and ToFieldsValueList will later pass Nothing for it.
  ''' </summary>
  Public Sub New(ByVal 訪問ランクID As String, _
                 ByVal 訪問ランク名 As String, _
                 ByVal 最終更新日時 As Nullable(Of DateTime), _
                 ByVal 最終更新者 As Nullable(Of Integer))
    ' Runs the parameterless constructor first, so the base-class setup is done before any member
    ' is assigned.
    Me.New()

    Me.訪問ランクID = 訪問ランクID
    Me.訪問ランク名 = 訪問ランク名
    Me.最終更新日時 = 最終更新日時
    Me.最終更新者 = 最終更新者
  End Sub

  ''' <summary>
  ''' Overwrites every member from one DataRow. DirectCast performs no conversion, so GetValue must
  ''' return a String, or a boxed DateTime or Integer for the nullable members; otherwise an
  ''' InvalidCastException is raised. A boxed DateTime unboxes straight into Nullable(Of DateTime),
  ''' and Nothing gives an empty member.
  ''' </summary>
  Public Overrides Sub SetValue(ByVal valueSet As DataRow)

    訪問ランクID = DirectCast(GetValue(valueSet, 訪問ランクマスターTableFieldsType.訪問ランクID), String)
    訪問ランク名 = DirectCast(GetValue(valueSet, 訪問ランクマスターTableFieldsType.訪問ランク名), String)
    最終更新日時 = DirectCast(GetValue(valueSet, 訪問ランクマスターTableFieldsType.最終更新日時), Nullable(Of DateTime))
    最終更新者 = DirectCast(GetValue(valueSet, 訪問ランクマスターTableFieldsType.最終更新者), Nullable(Of Integer))
  End Sub

  ''' <summary>
  ''' Builds one FieldValueType per member, in the same order as the descriptors are declared in
  ''' 訪問ランクマスターTableFieldsType, each carrying the member's value at the moment of the call.
  ''' </summary>
  Public Overrides Function ToFieldsValueList() As System.Collections.Generic.List(Of FieldValueType)
    ' A new list is built on every call, so changing the returned list never affects this row or
    ' any earlier result.
    Dim result As New System.Collections.Generic.List(Of FieldValueType)

    With result
      .Add(New FieldValueType(訪問ランクマスターTableFieldsType.訪問ランクID, 訪問ランクID))
      .Add(New FieldValueType(訪問ランクマスターTableFieldsType.訪問ランク名, 訪問ランク名))
      .Add(New FieldValueType(訪問ランクマスターTableFieldsType.最終更新日時, 最終更新日時))
      .Add(New FieldValueType(訪問ランクマスターTableFieldsType.最終更新者, 最終更新者))
    End With

    Return result
  End Function

End Class

''' <summary>
''' Its shared read-only descriptors are created once, on first use of the class, and serve as the
''' keys for both SetValue and ToFieldsValueList of the matching row class.
''' </summary>
Public Class 訪問ランクマスターTableFieldsType : Implements ITableFields

  ''' <summary>
  ''' The first argument writes the ASCII part in lower case (訪問ランクid) while the last keeps the
  ''' member's spelling. Only this ID column passes True for both flags.
  ''' </summary>
  Public Shared ReadOnly 訪問ランクID As New FieldType("訪問ランクid", FieldType.fieldTypes._CHARACTER, True, True, "訪問ランクID")
  ''' <summary>
  ''' 訪問ランク名 is the only column in this table whose first flag is True while its second flag is
  ''' False.
  ''' </summary>
  Public Shared ReadOnly 訪問ランク名 As New FieldType("訪問ランク名", FieldType.fieldTypes._CHARACTER, True, False, "訪問ランク名")
  ''' <summary>
  ''' Declared as a timestamp and read back into Nullable(Of DateTime), so a row may carry no value
  ''' for it.
  ''' </summary>
  Public Shared ReadOnly 最終更新日時 As New FieldType("最終更新日時", FieldType.fieldTypes._TIMESTAMP, False, False, "最終更新日時")
  Public Shared ReadOnly 最終更新者 As New FieldType("最終更新者", FieldType.fieldTypes._INTEGER, False, False, "最終更新者")

End Class

'--------------------------------------------------------------------------------------------------------------
'集計日マスター。
'マスターの内容：集計日マスター
'--------------------------------------------------------------------------------------------------------------
Public Class 集計日マスターTableDataSetType : Inherits DataSet

  ''' <summary>F/Y</summary>
  Public F_Y As Integer
  ''' <summary>集計開始日</summary>
  Public 集計開始日 As Nullable(Of DateTime)
  ''' <summary>集計終了日</summary>
  Public 集計終了日 As Nullable(Of DateTime)

  ''' <summary>
  ''' Leaves F_Y at 0 and both dates empty until SetValue or the other constructor assigns them.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' F_Y is a plain Integer, so unlike the two dates it always holds a number; passing 0 stores 0,
  ''' not an empty value.
  ''' </summary>
  Public Sub New(ByVal F_Y As Integer, _
                 ByVal 集計開始日 As Nullable(Of DateTime), _
                 ByVal 集計終了日 As Nullable(Of DateTime))
    Me.New()

    Me.F_Y = F_Y
    Me.集計開始日 = 集計開始日
    Me.集計終了日 = 集計終了日
  End Sub

  Public Overrides Sub SetValue(ByVal valueSet As DataRow)

    ' F_Y is the only non-nullable member here. DirectCast to Integer needs an exact boxed
    ' Integer, so a boxed Long or Short holding the same number raises InvalidCastException.
    F_Y = DirectCast(GetValue(valueSet, 集計日マスターTableFieldsType.F_Y), Integer)
    集計開始日 = DirectCast(GetValue(valueSet, 集計日マスターTableFieldsType.集計開始日), Nullable(Of DateTime))
    集計終了日 = DirectCast(GetValue(valueSet, 集計日マスターTableFieldsType.集計終了日), Nullable(Of DateTime))
  End Sub

  ''' <summary>
  ''' Returns three entries, in the order F_Y, 集計開始日, 集計終了日, each matching its declaration in
  ''' 集計日マスターTableFieldsType.
  ''' </summary>
  Public Overrides Function ToFieldsValueList() As System.Collections.Generic.List(Of FieldValueType)
    Dim result As New System.Collections.Generic.List(Of FieldValueType)

    With result
      .Add(New FieldValueType(集計日マスターTableFieldsType.F_Y, F_Y))
      .Add(New FieldValueType(集計日マスターTableFieldsType.集計開始日, 集計開始日))
      .Add(New FieldValueType(集計日マスターTableFieldsType.集計終了日, 集計終了日))
    End With

    Return result
  End Function

End Class

Public Class 集計日マスターTableFieldsType : Implements ITableFields

  ''' <summary>
  ''' The member is spelled F_Y because a slash can't appear in a Visual Basic identifier; both
  ''' strings keep F/Y.
  ''' </summary>
  Public Shared ReadOnly F_Y As New FieldType("F/Y", FieldType.fieldTypes._INTEGER, True, True, "F/Y")
  Public Shared ReadOnly 集計開始日 As New FieldType("集計開始日", FieldType.fieldTypes._TIMESTAMP, False, False, "集計開始日")
  Public Shared ReadOnly 集計終了日 As New FieldType("集計終了日", FieldType.fieldTypes._TIMESTAMP, False, False, "集計終了日")

End Class

'--------------------------------------------------------------------------------------------------------------
'顧客マスター。
'マスターの内容：顧客マスター
'--------------------------------------------------------------------------------------------------------------
Public Class 顧客マスターTableDataSetType : Inherits DataSet

  ''' <summary>顧客ID</summary>
  Public 顧客ID As Integer
  ''' <summary>会社名</summary>
  Public 会社名 As String
  ''' <summary>カイシャメイ</summary>
  Public カイシャメイ As String
  ''' <summary>支社名／支店名</summary>
  Public 支社名_支店名 As String
  ''' <summary>請求先住所</summary>
  Public 請求先住所 As String
  ''' <summary>市区町村</summary>
  Public 市区町村 As String
  ''' <summary>都道府県</summary>
  Public 都道府県 As String
  ''' <summary>郵便番号</summary>
  Public 郵便番号 As String
  ''' <summary>国名</summary>
  Public 国名 As String
  ''' <summary>電話番号</summary>
  Public 電話番号 As String
  ''' <summary>内線番号</summary>
  Public 内線番号 As String
  ''' <summary>FAX番号</summary>
  Public FAX番号 As String
  ''' <summary>電子メールアドレス</summary>
  Public 電子メールアドレス As String
  ''' <summary>取引先コード</summary>
  Public 取引先コード As Nullable(Of Integer)
  ''' <summary>営業担当者</summary>
  Public 営業担当者 As String
  ''' <summary>備考</summary>
  Public 備考 As String

  ''' <summary>
  ''' Leaves 顧客ID at 0 and the other fifteen members empty until they are filled.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Takes all sixteen values in column order. Only 顧客ID is a plain Integer; 取引先コード is the only
  ''' nullable member, and the remaining fourteen are strings.
  ''' </summary>
  Public Sub New(ByVal 顧客ID As Integer, _
                 ByVal 会社名 As String, _
                 ByVal カイシャメイ As String, _
                 ByVal 支社名_支店名 As String, _
                 ByVal 請求先住所 As String, _
                 ByVal 市区町村 As String, _
                 ByVal 都道府県 As String, _
                 ByVal 郵便番号 As String, _
                 ByVal 国名 As String, _
                 ByVal 電話番号 As String, _
                 ByVal 内線番号 As String, _
                 ByVal FAX番号 As String, _
                 ByVal 電子メールアドレス As String, _
                 ByVal 取引先コード As Nullable(Of Integer), _
                 ByVal 営業担当者 As String, _
                 ByVal 備考 As String)
    ' Runs the parameterless constructor first, so the base-class setup is done before the sixteen
    ' members are assigned.
    Me.New()

    Me.顧客ID = 顧客ID
    Me.会社名 = 会社名
    Me.カイシャメイ = カイシャメイ
    Me.支社名_支店名 = 支社名_支店名
    Me.請求先住所 = 請求先住所
    Me.市区町村 = 市区町村
    Me.都道府県 = 都道府県
    Me.郵便番号 = 郵便番号
    Me.国名 = 国名
    Me.電話番号 = 電話番号
    Me.内線番号 = 内線番号
    Me.FAX番号 = FAX番号
    Me.電子メールアドレス = 電子メールアドレス
    Me.取引先コード = 取引先コード
    Me.営業担当者 = 営業担当者
    Me.備考 = 備考
  End Sub

  ''' <summary>
  ''' Reads the sixteen columns in declaration order. 顧客ID must arrive as an exact boxed Integer,
  ''' and 取引先コード as a boxed Integer or Nothing, because DirectCast does not convert.
  ''' </summary>
  Public Overrides Sub SetValue(ByVal valueSet As DataRow)

    顧客ID = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.顧客ID), Integer)
    会社名 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.会社名), String)
    カイシャメイ = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.カイシャメイ), String)
    支社名_支店名 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.支社名_支店名), String)
    請求先住所 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.請求先住所), String)
    市区町村 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.市区町村), String)
    都道府県 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.都道府県), String)
    郵便番号 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.郵便番号), String)
    国名 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.国名), String)
    電話番号 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.電話番号), String)
    内線番号 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.内線番号), String)
    ' The member FAX番号 is keyed by a descriptor whose first argument is written fax番号 in lower
    ' case.
    FAX番号 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.FAX番号), String)
    電子メールアドレス = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.電子メールアドレス), String)
    取引先コード = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.取引先コード), Nullable(Of Integer))
    営業担当者 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.営業担当者), String)
    備考 = DirectCast(GetValue(valueSet, 顧客マスターTableFieldsType.備考), String)
  End Sub

  ''' <summary>
  ''' Sixteen entries are produced, one per member and in the same order as the descriptors in
  ''' 顧客マスターTableFieldsType.
  ''' </summary>
  Public Overrides Function ToFieldsValueList() As System.Collections.Generic.List(Of FieldValueType)
    Dim result As New System.Collections.Generic.List(Of FieldValueType)

    With result
      .Add(New FieldValueType(顧客マスターTableFieldsType.顧客ID, 顧客ID))
      .Add(New FieldValueType(顧客マスターTableFieldsType.会社名, 会社名))
      .Add(New FieldValueType(顧客マスターTableFieldsType.カイシャメイ, カイシャメイ))
      .Add(New FieldValueType(顧客マスターTableFieldsType.支社名_支店名, 支社名_支店名))
      .Add(New FieldValueType(顧客マスターTableFieldsType.請求先住所, 請求先住所))
      .Add(New FieldValueType(顧客マスターTableFieldsType.市区町村, 市区町村))
      .Add(New FieldValueType(顧客マスターTableFieldsType.都道府県, 都道府県))
      .Add(New FieldValueType(顧客マスターTableFieldsType.郵便番号, 郵便番号))
      .Add(New FieldValueType(顧客マスターTableFieldsType.国名, 国名))
      .Add(New FieldValueType(顧客マスターTableFieldsType.電話番号, 電話番号))
      .Add(New FieldValueType(顧客マスターTableFieldsType.内線番号, 内線番号))
      .Add(New FieldValueType(顧客マスターTableFieldsType.FAX番号, FAX番号))
      .Add(New FieldValueType(顧客マスターTableFieldsType.電子メールアドレス, 電子メールアドレス))
      .Add(New FieldValueType(顧客マスターTableFieldsType.取引先コード, 取引先コード))
      .Add(New FieldValueType(顧客マスターTableFieldsType.営業担当者, 営業担当者))
      .Add(New FieldValueType(顧客マスターTableFieldsType.備考, 備考))
    End With

    Return result
  End Function

End Class

Public Class 顧客マスターTableFieldsType : Implements ITableFields

  ''' <summary>
  ''' 顧客ID is the only column of this table that passes True for both flags; its first argument is
  ''' written 顧客id.
  ''' </summary>
  Public Shared ReadOnly 顧客ID As New FieldType("顧客id", FieldType.fieldTypes._INTEGER, True, True, "顧客ID")
  Public Shared ReadOnly 会社名 As New FieldType("会社名", FieldType.fieldTypes._CHARACTER, False, False, "会社名")
  Public Shared ReadOnly カイシャメイ As New FieldType("カイシャメイ", FieldType.fieldTypes._CHARACTER, False, False, "カイシャメイ")
  ''' <summary>
  ''' The member uses an underscore where the column text has a full-width slash, since that
  ''' character can't appear in an identifier.
  ''' </summary>
  Public Shared ReadOnly 支社名_支店名 As New FieldType("支社名／支店名", FieldType.fieldTypes._CHARACTER, False, False, "支社名／支店名")
  Public Shared ReadOnly 請求先住所 As New FieldType("請求先住所", FieldType.fieldTypes._CHARACTER, False, False, "請求先住所")
  Public Shared ReadOnly 市区町村 As New FieldType("市区町村", FieldType.fieldTypes._CHARACTER, False, False, "市区町村")
  Public Shared ReadOnly 都道府県 As New FieldType("都道府県", FieldType.fieldTypes._CHARACTER, False, False, "都道府県")
  Public Shared ReadOnly 郵便番号 As New FieldType("郵便番号", FieldType.fieldTypes._CHARACTER, False, False, "郵便番号")
  Public Shared ReadOnly 国名 As New FieldType("国名", FieldType.fieldTypes._CHARACTER, False, False, "国名")
  Public Shared ReadOnly 電話番号 As New FieldType("電話番号", FieldType.fieldTypes._CHARACTER, False, False, "電話番号")
  Public Shared ReadOnly 内線番号 As New FieldType("内線番号", FieldType.fieldTypes._CHARACTER, False, False, "内線番号")
  ''' <summary>
  ''' As with the ID columns, the ASCII letters in the first argument are lower-cased (fax番号), while
  ''' the last argument keeps FAX番号.
  ''' </summary>
  Public Shared ReadOnly FAX番号 As New FieldType("fax番号", FieldType.fieldTypes._CHARACTER, False, False, "FAX番号")
  Public Shared ReadOnly 電子メールアドレス As New FieldType("電子メールアドレス", FieldType.fieldTypes._CHARACTER, False, False, "電子メールアドレス")
  Public Shared ReadOnly 取引先コード As New FieldType("取引先コード", FieldType.fieldTypes._INTEGER, False, False, "取引先コード")
  Public Shared ReadOnly 営業担当者 As New FieldType("営業担当者", FieldType.fieldTypes._CHARACTER, False, False, "営業担当者")
  Public Shared ReadOnly 備考 As New FieldType("備考", FieldType.fieldTypes._CHARACTER, False, False, "備考")
  Public Shared ReadOnly 取引区分 As New FieldType("取引区分", FieldType.fieldTypes._CHARACTER, False, False, "取引区分")

End Class

'--------------------------------------------------------------------------------------------------------------
'顧客ランクマスター。
'マスターの内容：顧客ランクマスター
'--------------------------------------------------------------------------------------------------------------
Public Class 顧客ランクマスターTableDataSetType : Inherits DataSet

  ''' <summary>ランクID</summary>
  Public ランクID As Integer
  ''' <summary>顧客ID</summary>
  Public 顧客ID As Nullable(Of Integer)
  ''' <summary>チャージID</summary>
  Public チャージID As Nullable(Of Integer)
  ''' <summary>F/Y</summary>
  Public F_Y As Nullable(Of Integer)
  ''' <summary>ランク</summary>
  Public ランク As String
  ''' <summary>営業担当者ID</summary>
  Public 営業担当者ID As Nullable(Of Integer)

  ''' <summary>
  ''' Leaves ランクID at 0 and every other member empty.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' 営業担当者ID is taken as a plain Integer and widened into the nullable member, so a row built here
  ''' always has it set. To leave it empty, use the parameterless constructor and then SetValue, or
  ''' assign the field.
  ''' </summary>
  Public Sub New(ByVal ランクID As Integer, _
                 ByVal 顧客ID As Nullable(Of Integer), _
                 ByVal チャージID As Nullable(Of Integer), _
                 ByVal F_Y As Nullable(Of Integer), _
                 ByVal ランク As String, _
                 ByVal 営業担当者ID As Integer)
    ' Calls MyBase.New directly. Since the parameterless constructor does nothing more, the effect
    ' is the same as the Me.New used by the other row classes.
    MyBase.New()

    Me.ランクID = ランクID
    Me.顧客ID = 顧客ID
    Me.チャージID = チャージID
    Me.F_Y = F_Y
    Me.ランク = ランク
    Me.営業担当者ID = 営業担当者ID
  End Sub

  ''' <summary>
  ''' Unlike the other row classes, this one uses CType, which converts instead of demanding an
  ''' exact runtime type. For ランクID, a boxed Long or Decimal 5 becomes Integer 5, and a value
  ''' outside Integer's range raises OverflowException.
  ''' </summary>
  Public Overrides Sub SetValue(ByVal valueSet As DataRow)

    ランクID = CType(GetValue(valueSet, 顧客ランクマスターTableFieldsType.ランクID), Integer)
    顧客ID = CType(GetValue(valueSet, 顧客ランクマスターTableFieldsType.顧客ID), Nullable(Of Integer))
    チャージID = CType(GetValue(valueSet, 顧客ランクマスターTableFieldsType.チャージID), Nullable(Of Integer))
    ' Here F_Y is Nullable(Of Integer), so a rank row may have no F/Y, whereas 集計日マスター's F_Y
    ' always holds a number.
    F_Y = CType(GetValue(valueSet, 顧客ランクマスターTableFieldsType.F_Y), Nullable(Of Integer))
    ランク = CType(GetValue(valueSet, 顧客ランクマスターTableFieldsType.ランク), String)
    営業担当者ID = CType(GetValue(valueSet, 顧客ランクマスターTableFieldsType.営業担当者ID), Nullable(Of Integer))
  End Sub

  ''' <summary>
  ''' Returns six entries in the order ランクID, 顧客ID, チャージID, F_Y, ランク, 営業担当者ID, matching
  ''' 顧客ランクマスターTableFieldsType.
  ''' </summary>
  Public Overrides Function ToFieldsValueList() As System.Collections.Generic.List(Of FieldValueType)
    Dim result As New System.Collections.Generic.List(Of FieldValueType)

    With result
      .Add(New FieldValueType(顧客ランクマスターTableFieldsType.ランクID, ランクID))
      .Add(New FieldValueType(顧客ランクマスターTableFieldsType.顧客ID, 顧客ID))
      .Add(New FieldValueType(顧客ランクマスターTableFieldsType.チャージID, チャージID))
      .Add(New FieldValueType(顧客ランクマスターTableFieldsType.F_Y, F_Y))
      .Add(New FieldValueType(顧客ランクマスターTableFieldsType.ランク, ランク))
      .Add(New FieldValueType(顧客ランクマスターTableFieldsType.営業担当者ID, 営業担当者ID))
    End With

    Return result
  End Function

End Class

Public Class 顧客ランクマスターTableFieldsType : Implements ITableFields

  ''' <summary>
  ''' ランクID is this table's only column that passes True for both flags.
  ''' </summary>
  Public Shared ReadOnly ランクID As New FieldType("ランクid", FieldType.fieldTypes._INTEGER, True, True, "ランクID")
  Public Shared ReadOnly 顧客ID As New FieldType("顧客id", FieldType.fieldTypes._INTEGER, False, False, "顧客ID")
  Public Shared ReadOnly チャージID As New FieldType("チャージid", FieldType.fieldTypes._INTEGER, False, False, "チャージID")
  Public Shared ReadOnly F_Y As New FieldType("f/y", FieldType.fieldTypes._INTEGER, False, False, "F/Y")
  Public Shared ReadOnly ランク As New FieldType("ランク", FieldType.fieldTypes._CHARACTER, False, False, "ランク")
  ''' <summary>
  ''' Declared as an integer column and read into Nullable(Of Integer) by SetValue.
  ''' </summary>
  Public Shared ReadOnly 営業担当者ID As New FieldType("営業担当者id", FieldType.fieldTypes._INTEGER, False, False, "営業担当者ID")

End Class

'--------------------------------------------------------------------------------------------------------------
'顧客担当者マスター。
'マスターの内容：顧客担当者マスター
'--------------------------------------------------------------------------------------------------------------
Public Class 顧客担当者マスターTableDataSetType : Inherits DataSet

  ''' <summary>担当者ID</summary>
  Public 担当者ID As Integer
  ''' <summary>顧客ID</summary>
  Public 顧客ID As Nullable(Of Integer)
  ''' <summary>部署名</summary>
  Public 部署名 As String
  ''' <summary>役職</summary>
  Public 役職 As String
  ''' <summary>氏名</summary>
  Public 氏名 As String
  ''' <summary>シメイ</summary>
  Public シメイ As String
  ''' <summary>電話番号</summary>
  Public 電話番号 As String
  ''' <summary>内線番号</summary>
  Public 内線番号 As String
  ''' <summary>FAX番号</summary>
  Public FAX番号 As String
  ''' <summary>電子メールアドレス</summary>
  Public 電子メールアドレス As String
  ''' <summary>備考</summary>
  Public 備考 As String

  ''' <summary>
  ''' Leaves 担当者ID at 0 and the other ten members empty.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Takes eleven values in column order. 担当者ID is a plain Integer, 顧客ID may be Nothing, and the
  ''' rest are strings.
  ''' </summary>
  Public Sub New(ByVal 担当者ID As Integer, _
                 ByVal 顧客ID As Nullable(Of Integer), _
                 ByVal 部署名 As String, _
                 ByVal 役職 As String, _
                 ByVal 氏名 As String, _
                 ByVal シメイ As String, _
                 ByVal 電話番号 As String, _
                 ByVal 内線番号 As String, _
                 ByVal FAX番号 As String, _
                 ByVal 電子メールアドレス As String, _
                 ByVal 備考 As String)
    ' Runs the parameterless constructor first, so the base-class setup is done before the members
    ' are assigned.
    Me.New()

    Me.担当者ID = 担当者ID
    Me.顧客ID = 顧客ID
    Me.部署名 = 部署名
    Me.役職 = 役職
    Me.氏名 = 氏名
    Me.シメイ = シメイ
    Me.電話番号 = 電話番号
    Me.内線番号 = 内線番号
    Me.FAX番号 = FAX番号
    Me.電子メールアドレス = 電子メールアドレス
    Me.備考 = 備考
  End Sub

  ''' <summary>
  ''' Overwrites all eleven members from the DataRow. Because DirectCast does not convert, 担当者ID
  ''' must come back as an exact boxed Integer.
  ''' </summary>
  Public Overrides Sub SetValue(ByVal valueSet As DataRow)

    担当者ID = DirectCast(GetValue(valueSet, 顧客担当者マスターTableFieldsType.担当者ID), Integer)
    顧客ID = DirectCast(GetValue(valueSet, 顧客担当者マスターTableFieldsType.顧客ID), Nullable(Of Integer))
    部署名 = DirectCast(GetValue(valueSet, 顧客担当者マスターTableFieldsType.部署名), String)
    役職 = DirectCast(GetValue(valueSet, 顧客担当者マスターTableFieldsType.役職), String)
    氏名 = DirectCast(GetValue(valueSet, 顧客担当者マスターTableFieldsType.氏名), String)
    シメイ = DirectCast(GetValue(valueSet, 顧客担当者マスターTableFieldsType.シメイ), String)
    電話番号 = DirectCast(GetValue(valueSet, 顧客担当者マスターTableFieldsType.電話番号), String)
    内線番号 = DirectCast(GetValue(valueSet, 顧客担当者マスターTableFieldsType.内線番号), String)
    ' FAX番号 is keyed by the descriptor whose first argument is the lower-cased fax番号.
    FAX番号 = DirectCast(GetValue(valueSet, 顧客担当者マスターTableFieldsType.FAX番号), String)
    電子メールアドレス = DirectCast(GetValue(valueSet, 顧客担当者マスターTableFieldsType.電子メールアドレス), String)
    備考 = DirectCast(GetValue(valueSet, 顧客担当者マスターTableFieldsType.備考), String)
  End Sub

  ''' <summary>
  ''' Eleven entries are produced, in the same order as the descriptors in 顧客担当者マスターTableFieldsType.
  ''' </summary>
  Public Overrides Function ToFieldsValueList() As System.Collections.Generic.List(Of FieldValueType)
    Dim result As New System.Collections.Generic.List(Of FieldValueType)

    With result
      .Add(New FieldValueType(顧客担当者マスターTableFieldsType.担当者ID, 担当者ID))
      .Add(New FieldValueType(顧客担当者マスターTableFieldsType.顧客ID, 顧客ID))
      .Add(New FieldValueType(顧客担当者マスターTableFieldsType.部署名, 部署名))
      .Add(New FieldValueType(顧客担当者マスターTableFieldsType.役職, 役職))
      .Add(New FieldValueType(顧客担当者マスターTableFieldsType.氏名, 氏名))
      .Add(New FieldValueType(顧客担当者マスターTableFieldsType.シメイ, シメイ))
      .Add(New FieldValueType(顧客担当者マスターTableFieldsType.電話番号, 電話番号))
      .Add(New FieldValueType(顧客担当者マスターTableFieldsType.内線番号, 内線番号))
      .Add(New FieldValueType(顧客担当者マスターTableFieldsType.FAX番号, FAX番号))
      .Add(New FieldValueType(顧客担当者マスターTableFieldsType.電子メールアドレス, 電子メールアドレス))
      .Add(New FieldValueType(顧客担当者マスターTableFieldsType.備考, 備考))
    End With

    Return result
  End Function

End Class

Public Class 顧客担当者マスターTableFieldsType : Implements ITableFields

  ''' <summary>
  ''' 担当者ID is the only column of this table that passes True for both flags.
  ''' </summary>
  Public Shared ReadOnly 担当者ID As New FieldType("担当者id", FieldType.fieldTypes._INTEGER, True, True, "担当者ID")
  Public Shared ReadOnly 顧客ID As New FieldType("顧客id", FieldType.fieldTypes._INTEGER, False, False, "顧客ID")
  Public Shared ReadOnly 部署名 As New FieldType("部署名", FieldType.fieldTypes._CHARACTER, False, False, "部署名")
  Public Shared ReadOnly 役職 As New FieldType("役職", FieldType.fieldTypes._CHARACTER, False, False, "役職")
  Public Shared ReadOnly 氏名 As New FieldType("氏名", FieldType.fieldTypes._CHARACTER, False, False, "氏名")
  Public Shared ReadOnly シメイ As New FieldType("シメイ", FieldType.fieldTypes._CHARACTER, False, False, "シメイ")
  Public Shared ReadOnly 電話番号 As New FieldType("電話番号", FieldType.fieldTypes._CHARACTER, False, False, "電話番号")
  Public Shared ReadOnly 内線番号 As New FieldType("内線番号", FieldType.fieldTypes._CHARACTER, False, False, "内線番号")
  ''' <summary>
  ''' Lower-cases the ASCII letters in the first argument, as the ID columns do.
  ''' </summary>
  Public Shared ReadOnly FAX番号 As New FieldType("fax番号", FieldType.fieldTypes._CHARACTER, False, False, "FAX番号")
  Public Shared ReadOnly 電子メールアドレス As New FieldType("電子メールアドレス", FieldType.fieldTypes._CHARACTER, False, False, "電子メールアドレス")
  Public Shared ReadOnly 備考 As New FieldType("備考", FieldType.fieldTypes._CHARACTER, False, False, "備考")

End Class

End Namespace
