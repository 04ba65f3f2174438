''' <summary>
''' Scales a value by a power of ten, adds half away from zero only for Round, truncates toward zero
''' with Fix and scales back. Any kind other than Round therefore truncates.
''' </summary>
Public Class OriginalMath

    ''' <summary>小数点以下桁数にそって小数点以下処理します。</summary>
    ''' <param name="aValue">    [input]数量</param>
    ''' <param name="aFloatOffset">    [input]丸めを行う小数点以下桁数(0:小数点以下1までとなります)</param>
    ''' <param name="aFractionProcessingKind">    [input]断片処理の種類</param>
    ''' <returns>小数点以下処理値</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function FractionProcessing(ByVal aValue As Decimal, ByVal aFloatOffset As Short _
            , ByVal aFractionProcessingKind As IFractionProcessingKind.FractionProcessingKind) As Double
        Try
            If aFloatOffset < 0 Then
                Throw New ArgumentException("引数 aFloatOffset にマイナス値は指定できません。")
            End If
            ' Offsets above 28 make CDec(10 ^ aFloatOffset) exceed Decimal's range and throw
            ' OverflowException.
            Dim buffer As Decimal = aValue * CDec(10 ^ aFloatOffset)
            If aFractionProcessingKind = IFractionProcessingKind.FractionProcessingKind.Round Then
                If buffer < 0 Then
                    buffer -= CDec(0.5)
                Else
                    buffer += CDec(0.5)
                End If
            End If
            ' With offset 2, Round turns 1.235 into 123.5, then 124.0, giving 1.24, and -1.235
            ' gives -1.24; a non-Round kind turns 1.239 into 123, giving 1.23.
            buffer = Fix(buffer)
            If aFloatOffset > 0 Then
                buffer /= CDec(10 ^ aFloatOffset)
            End If
            Return buffer
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
