''' <summary>
''' Reference the enum as IFractionProcessingKind.FractionProcessingKind; the interface declares no
''' members to implement.
''' </summary>
Public Interface IFractionProcessingKind
  ''' <summary>
  ''' 端数処理
  ''' </summary>
  Enum FractionProcessingKind
    ''' <summary>切捨て</summary>
    Drop
    ''' <summary>四捨五入</summary>
    Round
  End Enum
End Interface
