''' <summary>
''' OriginalMath / Formater の端数処理
''' </summary>
Public Class FractionProcessingTests

    ''' <summary>
    ''' 四捨五入は0から遠い側へ丸め(負数も)、切捨ては0の側へ切り捨て、桁数分の0で書式化する
    ''' </summary>
    <Fact>
    Public Sub RoundAwayFromZero_DropTruncates()
        ' The Decimal literal 1.235 holds the third digit 5 exactly, and Round lifts it to 1.24.
        Assert.Equal(1.24, OriginalMath.FractionProcessing(1.235D, 2, IFractionProcessingKind.FractionProcessingKind.Round))
        ' -123.5 at zero places moves away from zero to -124.
        Assert.Equal(-124.0, OriginalMath.FractionProcessing(-123.5D, 0, IFractionProcessingKind.FractionProcessingKind.Round))
        ' Drop cuts -1.239 toward zero to -1.23, not down to -1.24.
        Assert.Equal(-1.23, OriginalMath.FractionProcessing(-1.239D, 2, IFractionProcessingKind.FractionProcessingKind.Drop))
        ' Formater takes a Double: -2.5 rounds to -3, and zero digits print no decimal point.
        Assert.Equal("-3", Formater.GetString(-2.5, 0, IFractionProcessingKind.FractionProcessingKind.Round))
        ' Drop leaves 1.5 as it is, and three digits pad it to "1.500".
        Assert.Equal("1.500", Formater.GetString(1.5, 3, IFractionProcessingKind.FractionProcessingKind.Drop))
    End Sub

    ''' <summary>
    ''' 小数点以下桁数にマイナス値は指定できない
    ''' </summary>
    <Fact>
    Public Sub NegativeOffset_Throws()
        Assert.Throws(Of ArgumentException)(Sub() OriginalMath.FractionProcessing(1D, -1, IFractionProcessingKind.FractionProcessingKind.Round))
    End Sub

End Class
