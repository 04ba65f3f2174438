''' <summary>
''' Turns numbers and data-row fields into display strings. The numeric overload rounds or truncates
''' through OriginalMath, then pads to a fixed count of decimals. The row overload returns a
''' caller-chosen fallback for database nulls.
''' </summary>
Public Class Formater : Implements IFractionProcessingKind
    ''' <summary>小数点以下桁数にそって小数点以下処理して文字列に変換します。</summary>
    ''' <param name="aValue">    [input]数量</param>
    ''' <param name="aFloatOffset">    [input]丸めを行う小数点以下桁数(0:小数点以下1までとなります)</param>
    ''' <param name="aFractionProcessingKind">    [input]断片処理の種類</param>
    ''' <returns>丸めた値</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function GetString(ByVal aValue As Double, ByVal aFloatOffset As Short _
            , ByVal aFractionProcessingKind As IFractionProcessingKind.FractionProcessingKind) As String
        Try
            ' The Double argument is widened to Decimal for this call; the result already has at
            ' most aFloatOffset decimals before formatting.
            Dim fraction As Double = OriginalMath.FractionProcessing(aValue, aFloatOffset, aFractionProcessingKind)

            If aFloatOffset = 0 Then
                Return fraction.ToString("0")
            Else
                ' The pattern has exactly aFloatOffset zeros, so trailing zeros are kept: with
                ' offset 2 and Round, 1.5 becomes "1.50" and 1.235 becomes "1.24".
                Return fraction.ToString("0." + New String("0"c, aFloatOffset))
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>文字列に変換します。</summary>
    ''' <param name="aTargetData">    [input]対象のdatarawデータ</param>
    ''' <param name="aTargetItem">    [input]対象の項目文字列</param>
    ''' <param name="aNullValue">    [input]NULL値の場合に返却する文字列（省略してNothingで取得）</param>
    ''' <returns>文字列[NotNothing]</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function GetString(aTargetData As DataRow, ByVal aTargetItem As String, Optional ByVal aNullValue As String = Nothing) As String
        Try
            If aTargetData(aTargetItem) Is DBNull.Value Then
                Return aNullValue
            Else
                ' Non-null values are converted to String implicitly; a column name the row lacks
                ' makes the DataRow indexer throw before the null check.
                Return aTargetData(aTargetItem)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
