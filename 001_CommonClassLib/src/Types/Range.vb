' Holds two public values of one type, Start and End, with a copy through Clone and a
' field-by-field Equals. Nothing compares the two values with each other, so Start may be greater
' than End.
Option Explicit On
Option Strict On

Namespace Types
Public Class Range(Of T)
  Implements ICloneable

#Region "公開関数"
  Public Sub New()
    ' For a value type T, assigning Nothing stores its default, such as 0 for Integer.
    Start = Nothing
    [End] = Nothing
  End Sub

  Public Sub New(ByVal Start As T, ByVal [End] As T)
    Me.Start = Start
    Me.End = [End]
  End Sub

  ''' <summary>
  ''' 自身の値のクローンを作成する
  ''' </summary>
  ''' <returns>自身のクローン</returns>
  ''' <remarks></remarks>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    ' Copies Start and End by plain assignment, so for a reference type T both ranges point at the
    ' same objects.
    Dim retRange As New Range(Of T)
    retRange.Start = Start
    retRange.End = [End]
    Return retRange
  End Function

  ''' <summary>
  ''' 自身の値と比較対象の値が等価であるか否かを確認する
  ''' </summary>
  ''' <param name="obj">比較対象の値</param>
  ''' <returns>
  ''' true。自身の値と比較の値は等価である
  ''' false。自身の値と比較の値は等価ではない
  ''' </returns>
  ''' <remarks></remarks>
  Public Overrides Function Equals(ByVal obj As Object) As Boolean
    If obj Is Nothing Then Return False
    ' Compares exact runtime types, so an instance of a class derived from Range(Of T) never
    ' equals a Range(Of T).
    If Not obj.GetType().Equals(GetType(Range(Of T))) Then Return False

    Dim p As Range(Of T) = DirectCast(obj, Range(Of T))
    ' Two Nothing values count as equal. For a value type T these Is Nothing tests are always
    ' false, so Equals decides.
    If p.Start Is Nothing AndAlso Start IsNot Nothing Then Return False
    If p.Start IsNot Nothing AndAlso Start Is Nothing Then Return False
    If p.Start IsNot Nothing AndAlso Start IsNot Nothing Then
      If Not p.Start.Equals(Start) Then Return False
    End If
    If p.End Is Nothing AndAlso [End] IsNot Nothing Then Return False
    If p.End IsNot Nothing AndAlso [End] Is Nothing Then Return False
    If p.End IsNot Nothing AndAlso [End] IsNot Nothing Then
      If Not p.End.Equals([End]) Then Return False
    End If

    Return True
  End Function
#End Region

#Region "公開変数"
  ''' <summary>開始</summary>
  Public Start As T
  ''' <summary>終端</summary>
  Public [End] As T
#End Region

End Class
End Namespace
