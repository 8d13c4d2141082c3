Imports System
Imports System.Collections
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
