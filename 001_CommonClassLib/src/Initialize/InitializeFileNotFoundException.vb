' Exception the settings reader throws when the INI file is absent, with the three standard
' exception constructors.
Namespace Initialize
Friend Class InitializeFileNotFoundException : Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class
End Namespace
