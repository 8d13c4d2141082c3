''' <summary>
''' Lists annotation kinds; None is zero, so an unset value means none.
''' </summary>
Public Enum Annotation
    None = 0
    CCDS = 1
    Cytobands = 2
End Enum
