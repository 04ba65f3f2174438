Namespace Accessor

    ''' <summary>
    ''' アプリケーション全体のアクセサ(Globals.Accessor)
    ''' 設定情報のPostgres接続情報からDBアクセサを生成し、各テーブルアクセサへ渡します。
    ''' </summary>
    Public Class Accessor

        ''' <summary>
        ''' テーブルアクセサへ渡すDBアクセサ
        ''' </summary>
        Public ReadOnly PostgreSQL As Db.PostgreSQLDbAccessor

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="initParam">アプリケーション設定情報</param>
        Public Sub New(ByVal initParam As CommonClassLib.Initialize.InitializingInfo)
            PostgreSQL = New Db.PostgreSQLDbAccessor(initParam.Postgres)
        End Sub

    End Class

End Namespace
