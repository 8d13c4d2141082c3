''' <summary>
''' Contract for a probe-set record: name, chromosome position and SNP flag, filled from split
''' fields and written back as text.
''' </summary>
Friend Interface Marker

    ReadOnly Property ProbeSet() As String
    ReadOnly Property ChromosomePosition() As Integer
    ReadOnly Property IsASNP() As Boolean
    Sub SetValues(ByVal items() As String, ByVal indexes As Fields, ByVal index As Integer)
    Function WriteLine(ByVal Options() As Boolean, ByVal Count As Integer, ByVal AddSNPName As Boolean) As String

End Interface
