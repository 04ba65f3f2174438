' Loads application settings from an INI file into five value-type groups: database connection,
' log folder and rotation limits, NAS share paths, web URLs and run mode. Read checks that the
' file exists, then pulls each key through the GetValue overloads. These call the Win32
' GetPrivateProfileString and validate presence, blank values, directory or file existence,
' integer parsing and inclusive ranges. The first failure throws an
' InitializeProblemFoundException. Until Read succeeds, the properties return default structures;
' because they return Structures, callers get copies and cannot change the stored settings through
' them.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Namespace Initialize
Public Class InitializingInfo
    ''' <summary>
    ''' Read may append a host suffix, so this literal is only the starting value.
    ''' </summary>
    Public VERSION As String = "T131210A" '!< 現在のバージョン
#Region "初期化ファイル値構造体"
    ''' <summary>
    ''' データベース接続関連情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure PostgresDBType
        Public IpAddress As String
        Public Port As Integer
        Public DbName As String
        Public UserName As String
        Public Password As String
    End Structure

    ''' <summary>
    ''' ログ用定数
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure LogType
        Public FilePath As String 'ログフォルダパス
        Public FileSize As Integer 'ファイルサイズ
        Public FileNumber As Integer 'ファイル数
    End Structure

    ''' <summary>
    ''' NASサーバアクセス関連情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure NASServer
        Public WorkIndicationPath As String '請求情報・作業指示書
        Public GeneralAffairsPath As String '総務
        Public BillPath As String '請求テンプレート
        Public ManagerFormatPath As String '管理帳票
        Public ExcelPassWord As String 'エクセルのパスワード
    End Structure

    ''' <summary>
    ''' Web関連情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure WebData
        Public BaseURL As String 'ベースURL
        Public LoginViewURL As String
        Public QuotationListURL As String
        Public MenuViewURL As String 'ログイン後のメニュー一覧画面
        Public DummyURL As String 'ダミー
    End Structure

    Public Structure ModeData
        Public AppMode As String 'モード
    End Structure

#End Region

    ''' <summary>
    ''' Declare Auto lets the runtime choose the ANSI or Unicode export; the returned character
    ''' count is ignored and the buffer is read instead.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString _
        Lib "KERNEL32.DLL" _
        Alias "GetPrivateProfileString" _
        (ByVal lpAppName As String, _
         ByVal lpKeyName As String, _
         ByVal lpDefault As String, _
         ByVal lpReturnedString As System.Text.StringBuilder, _
         ByVal nSize As Integer, _
         ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' These are filled only by Read; before it runs, every member is Nothing or zero.
    ''' </summary>
    Protected _Postgres As PostgresDBType
    Protected _Log As LogType
    Protected _nas As NASServer
    Protected _web As WebData
    Protected _mode As ModeData
    Protected TargetINIFile As String = Nothing             '!< 設定ファイル名

    ''' <summary>
    ''' Only stores the path; nothing is opened or checked until Read.
    ''' </summary>
    Public Sub New(ByVal aTargetINIFile As String)
        Me.TargetINIFile = aTargetINIFile

    End Sub

    ''' <summary>データベース接続関連情報</summary>
    Public Overridable ReadOnly Property Postgres As PostgresDBType
        Get
            Return _Postgres
        End Get
    End Property
    ''' <summary>ログ保存関連情報</summary>
    Public ReadOnly Property Log As LogType
        Get
            Return _Log
        End Get
    End Property
    ''' <summary>NASサーバアクセス関連情報</summary>
    Public ReadOnly Property NAS As NASServer
        Get
            Return _nas
        End Get
    End Property
    ''' <summary>Web関連情報</summary>
    Public ReadOnly Property Web As WebData
        Get
            Return _web
        End Get
    End Property
    ''' <summary>実行モード関連情報</summary>
    Public ReadOnly Property Mode As ModeData
        Get
            Return _mode
        End Get
    End Property

    ''' <summary>設定ファイルの内容を読み込みます。</summary>
    '''<exception cref="InitializeFileNotFoundException"  />
    '''<exception cref="InitializeProblemFoundException"  />
    Public Overridable Sub Read()
        '設定ファイルの存在確認
        If File.Exists(TargetINIFile) = False Then
            ' A missing file is reported with this distinct exception type before any key is read,
            ' so callers can tell it apart from bad content.
            Throw New InitializeFileNotFoundException(String.Format("初期化ファイル({0})が見つかりません。", TargetINIFile))
        End If


        '<DataBase SessionInfo>
        Dim sectionName As String = "Postgres"
        With _Postgres
            .IpAddress = GetValue(sectionName, "IpAddress", True, False, False)
            ' Port must parse as an integer within 0 to 65535 inclusive; for example, 70000 raises
            ' the IsOver problem.
            .Port = GetValue(sectionName, "Port", True, 0, 65535)
            .DbName = GetValue(sectionName, "DataBaseName", True, False, False)
            .UserName = GetValue(sectionName, "UserName", True, False, False)
            ' Password may be blank, but the key itself must be present, because a missing key
            ' throws whatever aIndispensability is.
            .Password = GetValue(sectionName, "Password", False, False, False)
        End With
        ' Reads Globals.InitParam, not this instance, so it must be assigned before Read runs and
        ' hold a host by this point, or this throws NullReferenceException.
        Dim p As InitializingInfo.PostgresDBType = Globals.InitParam.Postgres
        If (p.IpAddress.Equals("192.168.1.200") = False) Then
            ' When the host differs from the one compared above, VERSION becomes the old text
            ' followed by " [TargetHost:" plus this instance's freshly read host and "]".
            VERSION = String.Format("{0} [TargetHost:{1}]", VERSION, _Postgres.IpAddress)
        End If

        '<Log>
        sectionName = "log"
        With _Log
            ' LogFilePath must name an existing directory: the path flag is on and the file flag
            ' is off.
            .FilePath = GetValue(sectionName, "LogFilePath", True, True, False)
            ' Size must fall within 1024 to 10485760 (10 × 1024 × 1024) inclusive; the file count
            ' must be within 2 to 999.
            .FileSize = GetValue(sectionName, "LogFileSize", True, 1024, 1024 * 1024 * 10)
            .FileNumber = GetValue(sectionName, "LogFileNumber", True, 2, 999)
        End With
        ' Lets callers append a file name directly: "C:\log" becomes "C:\log\".
        If _Log.FilePath.EndsWith("\") = False Then
            _Log.FilePath = _Log.FilePath + ("\")
        End If

        'NASサーバ
        sectionName = "nas"
        With _nas
            ' The NAS entries are required but not checked for existence, since both path flags
            ' are False.
            .WorkIndicationPath = GetValue(sectionName, "WorkIndicationPath", True, False, False)
            .GeneralAffairsPath = GetValue(sectionName, "GeneralAffairsPath", True, False, False)
            .BillPath = GetValue(sectionName, "BillPath", True, False, False)
            .ManagerFormatPath = GetValue(sectionName, "ManagerFormatPath", True, False, False)
            .ExcelPassWord = GetValue(sectionName, "ExcelPassWord", True, False, False)
        End With

        '<web>
        sectionName = "web"
        With _web
            .BaseURL = GetValue(sectionName, "BaseURL", True, False, False)
            .LoginViewURL = GetValue(sectionName, "LoginViewURL", True, False, False)
            .MenuViewURL = GetValue(sectionName, "MenuViewURL", True, False, False)
            '見積一覧画面
            .QuotationListURL = GetValue(sectionName, "QuotationListURL", True, False, False)
            .DummyURL = GetValue(sectionName, "DummyURL", True, False, False)
        End With
        sectionName = "mode"
        With _mode
            ' AppMode is returned as trimmed text; no set of allowed values is enforced here.
            .AppMode = GetValue(sectionName, "AppMode", True, False, False)
        End With

    End Sub

    Protected Overridable Overloads Function GetValue(ByVal aSectionName As String _
            , ByVal aKeyName As String, ByVal aType As Type, ByVal aIndispensability As Boolean) As Object
        ' The range is 0 to 0, so with aType Integer only the value 0 passes; the caller casts the
        ' Object result.
        Return GetValue(aSectionName, aKeyName, aType, aIndispensability, False, False, 0, 0)
    End Function

    Protected Overridable Overloads Function GetValue(ByVal aSectionName As String _
            , ByVal aKeyName As String, ByVal aIndispensability As Boolean, ByVal aIncludeOfPath As Boolean _
            , ByVal aIncludeOfFile As Boolean) As String
        ' String form: range checks do not apply, and the Object result is cast back to String.
        Return DirectCast(GetValue(aSectionName, aKeyName, GetType(String), aIndispensability, aIncludeOfPath, aIncludeOfFile, 0, 0), String)
    End Function

    Protected Overridable Overloads Function GetValue(ByVal aSectionName As String _
            , ByVal aKeyName As String, ByVal aIndispensability As Boolean, ByVal aMinValue As Integer, ByVal aMaxValue As Integer) As Integer
        ' Integer form: path checks are off, and the boxed result is unboxed back to Integer.
        Return DirectCast(GetValue(aSectionName, aKeyName, GetType(Integer), aIndispensability, False, False, aMinValue, aMaxValue), Integer)
    End Function

    Protected Overridable Overloads Function GetValue(ByVal aSectionName As String _
            , ByVal aKeyName As String, ByVal aType As Type, ByVal aIndispensability As Boolean _
            , ByVal aIncludeOfPath As Boolean, ByVal aIncludeOfFile As Boolean, ByVal aMinValue As Integer, ByVal aMaxValue As Integer) As Object
        ' The API truncates values to the capacity less the terminating null, so the buffer holds
        ' the longest path or URL a setting can give.
        Dim buff As New StringBuilder(32767)
        ' The sentinel default lets a missing key be told apart from a present but empty one; a
        ' value that literally equals the sentinel text is also treated as missing.
        GetPrivateProfileString(aSectionName, aKeyName, "[Not Found]", buff, buff.Capacity, TargetINIFile)
        'キーの見つからない場合
        If buff.ToString.Equals("[Not Found]") = True Then
            Throw InitializeProblemFoundExceptionFactory.CreateInstance(aSectionName, aKeyName, InitializeProblemFoundExceptionFactory.ProblemKinds.NotFound)
        End If
        '必須項目である場合で未指定である場合
        If aIndispensability = True AndAlso buff.ToString.Trim.Equals(String.Empty) Then
            ' Blank is judged after trimming, so spaces alone count as unspecified; optional keys
            ' skip this check and may return an empty string.
            Throw InitializeProblemFoundExceptionFactory.CreateInstance(aSectionName, aKeyName, InitializeProblemFoundExceptionFactory.ProblemKinds.NotValue)
        End If
        ' Dispatch compares full type names, so only String and Integer are accepted.
        Select Case aType.FullName
            Case GetType(String).FullName
                ' Existence is tested on the trimmed value, the same text that is returned.
                If aIncludeOfPath = True AndAlso aIncludeOfFile = False AndAlso Directory.Exists(buff.ToString.Trim) = False Then
                    Throw InitializeProblemFoundExceptionFactory.CreateInstance(aSectionName, aKeyName, InitializeProblemFoundExceptionFactory.ProblemKinds.NotFoundPath)
                End If
                ' With both flags on, the value must be an existing file; a directory fails this
                ' File.Exists test.
                If aIncludeOfPath = True AndAlso aIncludeOfFile = True AndAlso File.Exists(buff.ToString.Trim) = False Then
                    Throw InitializeProblemFoundExceptionFactory.CreateInstance(aSectionName, aKeyName, InitializeProblemFoundExceptionFactory.ProblemKinds.NotFoundPathOrFile)
                End If
                Return buff.ToString.Trim
            Case GetType(Integer).FullName
                Dim iValue As Integer = 0
                ' TryParse uses integer style, so "1.5" and values beyond Integer range fail and
                ' are reported as NotNumeric.
                If Integer.TryParse(buff.ToString, iValue) = False Then
                    Throw InitializeProblemFoundExceptionFactory.CreateInstance(aSectionName, aKeyName, InitializeProblemFoundExceptionFactory.ProblemKinds.NotNumeric)
                End If
                ' Both bounds are inclusive: with 2 and 999, the values 2 and 999 pass while 1 and
                ' 1000 fail.
                If iValue < aMinValue OrElse aMaxValue < iValue Then
                    Throw InitializeProblemFoundExceptionFactory.CreateInstance(aSectionName, aKeyName, InitializeProblemFoundExceptionFactory.ProblemKinds.IsOver, aMinValue, aMaxValue)
                End If
                Return iValue
            Case Else
                ' Any other type is a caller error rather than a settings problem, so a plain
                ' ArgumentException is raised.
                Throw New ArgumentException("引数 aType に指定できる型は String または Integer のいずれかに限られます。")
        End Select
    End Function

End Class
End Namespace
