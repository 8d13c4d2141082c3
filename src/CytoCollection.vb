Imports System
Imports System.Collections
''' <summary>
''' One band of a cytoband file: fields(1) is the start, fields(2) the end and fields(3) the name,
''' such as p36.33.
''' </summary>
Public Class Cytogenetic
    Private gStart, gEnd As Integer
    Private gName As String
    Private Shared ReadOnly LabelFont As New Font(FontFamily.GenericSansSerif, 7, GraphicsUnit.Pixel)

    Public Sub New(ByVal fields() As String)
        gStart = CInt(fields(1))
        gEnd = CInt(fields(2))
        gName = fields(3)
    End Sub

    ''' <summary>
    ''' Draws the band as a box on the row at Offset.Y, placed like CCDS.Draw, and writes its name
    ''' above the row when LabelPosition is set and below it otherwise, so that the names of
    ''' neighbouring bands do not overwrite each other.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal colour As Brush, ByVal scale As Single, ByVal Offset As Point, ByVal LabelPosition As Boolean)
        Dim Band As Rectangle
        Dim Length As Integer = CInt((gEnd - gStart) * scale)

        If Length = 0 Then Length = 1
        Band = New Rectangle(20 + CInt((gStart - Offset.X) * scale), Offset.Y, Length, 10)
        g.FillRectangle(colour, Band)
        g.DrawRectangle(Pens.Black, Band)
        If LabelPosition Then
            g.DrawString(gName, LabelFont, Brushes.Black, Band.X, Offset.Y - 9)
        Else
            g.DrawString(gName, LabelFont, Brushes.Black, Band.X, Offset.Y + 10)
        End If
    End Sub

    Public ReadOnly Property StartOfRegion() As Integer
        Get
            Return gStart
        End Get
    End Property
    Public ReadOnly Property EndOfRegion() As Integer
        Get
            Return gEnd
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return gName
        End Get
    End Property
End Class
''' <summary>
''' Orders Cytogenetic items by StartOfRegion, and Nothing sorts before any item.
''' </summary>
Public Class CytoSort
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        If x Is Nothing OrElse y Is Nothing Then
            If y IsNot Nothing Then Return -1
            If x IsNot Nothing Then Return 1
            Return 0
        End If
        Dim FirstCyto As Cytogenetic = CType(x, Cytogenetic)
        Dim SecondCyto As Cytogenetic = CType(y, Cytogenetic)

        Return (FirstCyto.StartOfRegion - SecondCyto.StartOfRegion)
    End Function
End Class
''' <summary>
''' Compares a Cytogenetic in x with a position in y. The result is 0 when the position lies
''' within the region, both ends inclusive.
''' </summary>
Public Class CytoSearchPlace
    Implements IComparer


    'Make sure that both A and B are not null
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Unlike CytoSort, a Nothing here sorts after any item.
        If y Is Nothing OrElse x Is Nothing Then
            If x IsNot Nothing Then Return -1
            If y IsNot Nothing Then Return 1
            Return 0
        End If
        Dim cyto As Cytogenetic = CType(x, Cytogenetic)
        Dim place As Integer = CInt(y)


        ' For region 100 to 200, place 100 or 200 gives 0, 50 gives 1 and 250 gives -1.
        If cyto.StartOfRegion <= place And cyto.EndOfRegion >= place Then
            Return 0
        ElseIf cyto.StartOfRegion > place Then
            Return 1
        ElseIf cyto.StartOfRegion < place Then
            Return -1
        End If

        ' should never come to here
        Return 0
    End Function

End Class
