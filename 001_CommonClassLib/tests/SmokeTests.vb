Public Class SmokeTests
    <Fact>
    Public Sub FractionRounds()
        Assert.Equal("3", Formater.GetString(2.6, 0, IFractionProcessingKind.FractionProcessingKind.Round))
    End Sub
End Class
