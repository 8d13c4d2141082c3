' Stores per-sample SNP values (an LOH integer and a clamped allele difference) on top of the CNV
' record, and supplies comparers that sort or binary-search CNV records by probe set or chromosome
' position. The constructor sizes both arrays to Count and fills slot 0; later rows are added with
' SetValues at other indexes. ResetArrays repacks the arrays to an affected/unaffected layout and
' clears the mask, so SetMasks must run again before LOHMask is read. Each search comparer takes
' an element as x and a key as y, and must be used on an array sorted by the matching sort
' comparer.
#Region "Sorts and Searches"
Public Class SNP
    Inherits CNV
    ''' <summary>
    ''' One LOH value per sample: the parsed integer, or 2 when the text cannot be parsed.
    ''' </summary>
    Dim ThisLOH As Integer()
    ''' <summary>
    ''' Zero unless SetMasks finds one nonzero LOH value shared by every affected sample and by no
    ''' later sample.
    ''' </summary>
    Dim ThisLOHMask As Integer
    ''' <summary>
    ''' Per-sample allele differences, kept within -3 to 3 by SetValues.
    ''' </summary>
    Dim ThisAlleleDifference As Single()
    Dim ThisRSName As String
    Friend Sub New(ByVal items() As String, ByVal indexes As Structures.Fields, ByVal Count As Integer)
        MyBase.New(items, indexes, Count, True)
        ' Stored upper-cased; stays Nothing when the input has no such column.
        If indexes.RSName > -1 Then ThisRSName = items(indexes.RSName).ToUpper
        Try
            If indexes.LOH > -1 Then ReDim ThisLOH(Count - 1)
        Catch ex As Exception
        End Try
        Try
            If indexes.AlleleDifference > -1 Then ReDim ThisAlleleDifference(Count - 1)
        Catch ex As Exception
        End Try
        ' The constructor's own row always goes into slot 0.
        SetValues(items, indexes, 0)
    End Sub
    Friend Sub SetValues(ByVal items() As String, ByVal indexes As Structures.Fields, ByVal index As Integer)
        MyBase.SetValues(items, indexes, index)
        Try
            If indexes.LOH > -1 Then
                ' A "null" entry, in any case, leaves the slot unchanged, which is zero unless
                ' written before; text such as "abc" makes CInt throw, and the catch stores 2.
                If items(indexes.LOH).ToLower <> "null" Then ThisLOH(index) = CInt(items(indexes.LOH))
            End If
        Catch ex As Exception
            ThisLOH(index) = 2
        End Try
        Try
            If indexes.AlleleDifference > -1 Then
                If items(indexes.AlleleDifference).ToLower <> "null" Then ThisAlleleDifference(index) = CSng(items(indexes.AlleleDifference))
                ' Out-of-range values are clamped, so 4.2 becomes 3 and -5 becomes -3.
                If ThisAlleleDifference(index) > 3 Then
                    ThisAlleleDifference(index) = 3
                ElseIf ThisAlleleDifference(index) < -3 Then
                    ThisAlleleDifference(index) = -3
                End If
            End If
        Catch ex As Exception
            ' Unparseable text stores 0.
            ThisAlleleDifference(index) = 0
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds each array with NumberofAffects + NumberofUnaffects slots. With KeepUnaffected the
    ''' last old entries fill the tail, copied backwards, and the affected slots stay zero.
    ''' Otherwise the first NumberofAffects entries are kept, and the unaffected slots stay zero.
    ''' Example: old length 10, 3 affects, 4 unaffects, kept: new(6..3) takes old(9..6).
    ''' </summary>
    Friend Sub ResetArrays(ByVal NumberofAffects As Integer, ByVal NumberofUnaffects As Integer, ByVal KeepUnaffected As Boolean)
        ' The mask depends on the old layout, so it is cleared here.
        ThisLOHMask = 0
        MyBase.ResetArrays(NumberofAffects, NumberofUnaffects, KeepUnaffected)
        If Not ThisLOH Is Nothing Then
            Dim newarray(NumberofAffects + NumberofUnaffects - 1) As Integer
            Dim oldIndex As Integer, index As Integer
            If KeepUnaffected Then
                oldIndex = ThisLOH.GetUpperBound(0)
                For index = NumberofAffects + NumberofUnaffects - 1 To NumberofAffects Step -1
                    newarray(index) = ThisLOH(oldIndex)
                    oldIndex -= 1
                Next
            Else
                For index = 0 To NumberofAffects - 1
                    newarray(index) = ThisLOH(index)
                Next
            End If
            ThisLOH = newarray
        End If
        If Not ThisAlleleDifference Is Nothing Then
            Dim newarray(NumberofAffects + NumberofUnaffects - 1) As Single
            Dim oldIndex As Integer, index As Integer
            If KeepUnaffected Then
                oldIndex = ThisAlleleDifference.GetUpperBound(0)
                For index = NumberofAffects + NumberofUnaffects - 1 To NumberofAffects Step -1
                    newarray(index) = ThisAlleleDifference(oldIndex)
                    oldIndex -= 1
                Next
            Else
                For index = 0 To NumberofAffects - 1
                    newarray(index) = ThisAlleleDifference(index)
                Next
            End If
            ThisAlleleDifference = newarray
        End If
    End Sub
    Public ReadOnly Property LOHs() As Integer()
        Get
            Return ThisLOH
        End Get
    End Property
    Public ReadOnly Property LOH(ByVal index As Integer) As Integer
        Get
            ' Reports 0 or 1 only, so the parse-failure value 2 reads as 1.
            If ThisLOH(index) > 1 Then
                Return 1
            ElseIf ThisLOH(index) < 0 Then
                Return 0
            Else
                Return ThisLOH(index)
            End If
        End Get
    End Property
    Public ReadOnly Property AlleleDifferences() As Single()
        Get
            Return ThisAlleleDifference
        End Get
    End Property
    Public ReadOnly Property AlleleDifference(ByVal index As Integer) As Single
        Get
            ' The top is capped at 2.95 rather than 3, so a stored 3 reads as 2.95.
            If ThisAlleleDifference(index) > 2.95 Then
                Return 2.95F
            ElseIf ThisAlleleDifference(index) < -3 Then
                Return -3
            Else
                Return ThisAlleleDifference(index)
            End If
        End Get
    End Property
    Public ReadOnly Property RSName() As String
        Get
            Return ThisRSName
        End Get
    End Property
    ''' <summary>
    ''' The mask becomes ThisLOH(0) only if all affected entries equal it and every entry after them
    ''' differs. For LOH {1,1,0,2} with 2 affecteds the mask is 1; {1,1,1,0} gives 0. ThisLOH must
    ''' exist and hold at least one entry.
    ''' </summary>
    Public Overloads Sub SetMasks(ByVal NumberOfAffecteds As Integer)
        MyBase.SetMasks(NumberOfAffecteds)
        If ThisLOH(0) = 0 Then
            ThisLOHMask = 0
        Else
            ThisLOHMask = ThisLOH(0)
            For index As Integer = 1 To NumberOfAffecteds - 1
                If ThisLOHMask <> ThisLOH(index) Then
                    ThisLOHMask = 0
                    Exit Sub
                End If
            Next
            For index As Integer = NumberOfAffecteds To ThisLOH.GetUpperBound(0)
                If ThisLOHMask = ThisLOH(index) Then
                    ThisLOHMask = 0
                    Exit Sub
                End If
            Next
        End If
    End Sub
    Public ReadOnly Property LOHMask() As Integer
        Get
            Return ThisLOHMask
        End Get
    End Property
    ''' <summary>
    ''' Options(3) and Options(4) switch the LOH and allele-difference columns on. Count is the last
    ''' index written, not a length, so Count + 1 values go out per column.
    ''' </summary>
    Public Overloads Function WriteLine(ByVal Options() As Boolean, ByVal Count As Integer, ByVal AddSNPName As Boolean) As String
        Dim index As Integer
        Dim mystring As New System.Text.StringBuilder
        ' The base writes no name, so the name is appended once, at the end, below.
        mystring.Append(MyBase.WriteLine(Options, Count, False))
        If Options(3) Then
            For index = 0 To Count
                mystring.Append(vbTab + ThisLOH(index).ToString)
            Next
        End If
        If Options(4) Then
            For index = 0 To Count
                mystring.Append(vbTab + ThisAlleleDifference(index).ToString)
            Next
        End If

        If AddSNPName Then
            ' A blank name is written as "~" so the column count stays fixed.
            If RSName.Trim = "" Then
                mystring.Append(vbTab + "~")
            Else
                mystring.Append(vbTab + ThisRSName)
            End If
        End If
        Return mystring.ToString
    End Function

End Class
''' <summary>
''' Compares a CNV element against a probe-set string key. It is meant for binary search over an
''' array ordered by CNVSort, so both must order ProbeSet the same way.
''' </summary>
Public Class CNVBinarySearch
    Implements System.Collections.IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Nothing sorts after every record; two Nothings compare equal.
        If x Is Nothing OrElse y Is Nothing Then
            If x Is Nothing Then Return 1
            If y Is Nothing Then Return -1
            Return 0
        End If
        Dim xvalue As CNV = CType(x, CNV)
        Dim yvalue As String = CStr(y)
        If xvalue.ProbeSet = yvalue Then
            Return 0
        ElseIf xvalue.ProbeSet > yvalue Then
            Return 1
        Else
            Return -1
        End If
    End Function
End Class
''' <summary>
''' Orders CNV records by ProbeSet, matching the order that CNVBinarySearch expects.
''' </summary>
Public Class CNVSort
    Implements System.Collections.IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        If x Is Nothing OrElse y Is Nothing Then
            If x Is Nothing Then Return 1
            If y Is Nothing Then Return -1
            Return 0
        End If
        Dim xValue As CNV = CType(x, CNV)
        Dim yValue As CNV = CType(y, CNV)
        If xValue.ProbeSet = yValue.ProbeSet Then
            Return 0
        ElseIf xValue.ProbeSet > yValue.ProbeSet Then
            Return 1
        Else
            Return -1
        End If
    End Function
End Class
''' <summary>
''' The sign of the position difference gives the order: negative when x lies before y on the
''' chromosome.
''' </summary>
Public Class SortByPlace
    Implements System.Collections.IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        If x Is Nothing OrElse y Is Nothing Then
            If x Is Nothing Then Return 1
            If y Is Nothing Then Return -1
            Return 0
        End If
        Dim xValue As CNV = CType(x, CNV)
        Dim yValue As CNV = CType(y, CNV)
        Return xValue.ChromosomePosition - yValue.ChromosomePosition
    End Function
End Class
''' <summary>
''' Gives the same ProbeSet order as CNVSort, reached by two greater-than tests instead of an
''' equality test.
''' </summary>
Public Class SortByProbset
    Implements System.Collections.IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        If x Is Nothing OrElse y Is Nothing Then
            If x Is Nothing Then Return 1
            If y Is Nothing Then Return -1
            Return 0
        End If
        Dim xValue As CNV = CType(x, CNV)
        Dim yValue As CNV = CType(y, CNV)
        If xValue.ProbeSet > yValue.ProbeSet Then
            Return 1
        ElseIf yValue.ProbeSet > xValue.ProbeSet Then
            Return -1
        Else
            Return 0
        End If
    End Function
End Class
''' <summary>
''' Finds a record by an Integer chromosome position in an array sorted by SortByPlace; a zero
''' result means the position matches exactly.
''' </summary>
Public Class BinarySearchByPlace
    Implements System.Collections.IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        If x Is Nothing OrElse y Is Nothing Then
            If x Is Nothing Then Return 1
            If y Is Nothing Then Return -1
            Return 0
        End If
        Dim xValue As CNV = CType(x, CNV)
        Dim yValue As Integer = CInt(y)
        Return xValue.ChromosomePosition - yValue
    End Function
End Class
#End Region
