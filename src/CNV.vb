''' <summary>
''' Holds one marker row of a copy-number table: its probe set, chromosome and position, plus
''' per-sample arrays of copy-number state, log2 ratio and smoothed signal. Each array is allocated
''' only when its column exists. One constructor reads sample 0 from the row. The other only sizes
''' the arrays, so SetValues must then be called once per sample index. ResetArrays later cuts the
''' arrays down to affected plus unaffected samples, SetMasks finds a state shared by every affected
''' sample and absent from the rest, and WriteLine writes the row back as tab-separated text with
''' chromosomes 23 and 24 shown as X and Y.
''' </summary>
Public Class CNV
    Implements Marker

    Private ThisProbeSet As String
    Private ThisChromosome As Integer
    Private ThisChromosomePosition As Integer

    ''' <summary>
    ''' One entry per sample; stays Nothing when the file has no copy-number state column, which
    ''' ResetArrays checks before resizing.
    ''' </summary>
    Private ThisCNstate() As Integer
    ''' <summary>
    ''' Holds 2 when no single state separates the affected samples from the others; otherwise holds
    ''' the state that SetMasks found.
    ''' </summary>
    Private ThisCNStateMask As Integer
    Private ThisLog2Ratio() As Single
    Private ThisSmoothSignal() As Single
    Private ThisIsASNP As Boolean

    ''' <summary>
    ''' Fills sample 0 from this row. The other constructor only sizes the arrays.
    ''' </summary>
    Friend Sub New(ByVal items() As String, ByVal indexes As Structures.Fields, ByVal Count As Integer)
        ThisProbeSet = items(indexes.probeset)
        ' X and Y are stored as 23 and 24 so that the chromosome fits an integer field; any other
        ' text must parse as a number.
        Select Case items(indexes.chromosome)
            Case "Y"
                ThisChromosome = 24
            Case "X"
                ThisChromosome = 23
            Case Else
                ThisChromosome = CInt(items(indexes.chromosome))
        End Select
        ThisChromosomePosition = CInt(items(indexes.ChromosomePosition))
        ' An index of -1 marks a missing column, so that array stays Nothing; Count is the number
        ' of samples, giving slots 0 to Count - 1.
        If indexes.CNstate > -1 Then ReDim ThisCNstate(Count - 1)
        If indexes.Log2Ratio > -1 Then ReDim ThisLog2Ratio(Count - 1)
        If indexes.SmoothSignal > -1 Then ReDim ThisSmoothSignal(Count - 1)
        SetValues(items, indexes, 0)
    End Sub
    ''' <summary>
    ''' Sizes the arrays like the other constructor but stores no values, so the caller fills each
    ''' sample with SetValues; SNP sets the flag that makes WriteLine skip its dash columns.
    ''' </summary>
    Friend Sub New(ByVal items() As String, ByVal indexes As Structures.Fields, ByVal Count As Integer, ByVal SNP As Boolean)
        ThisIsASNP = SNP
        ThisProbeSet = items(indexes.probeset)
        Select Case items(indexes.chromosome)
            Case "Y"
                ThisChromosome = 24
            Case "X"
                ThisChromosome = 23
            Case Else
                ThisChromosome = CInt(items(indexes.chromosome))
        End Select
        ThisChromosomePosition = CInt(items(indexes.ChromosomePosition))
        If indexes.CNstate > -1 Then ReDim ThisCNstate(Count - 1)
        If indexes.Log2Ratio > -1 Then ReDim ThisLog2Ratio(Count - 1)
        If indexes.SmoothSignal > -1 Then ReDim ThisSmoothSignal(Count - 1)
    End Sub
    ''' <summary>
    ''' Each column is parsed in its own Try, so a bad value in one column does not stop the others.
    ''' An unparsable copy-number state falls back to 2, a log2 ratio to 0 and a smoothed signal to
    ''' 2.
    ''' </summary>
    Friend Sub SetValues(ByVal items() As String, ByVal Indexes As Structures.Fields, ByVal index As Integer) Implements Marker.SetValues
        Try
            If Indexes.CNstate > -1 Then ThisCNstate(index) = CInt(items(Indexes.CNstate))
        Catch ex As Exception
            ThisCNstate(index) = 2
        End Try
        Try
            If Indexes.Log2Ratio > -1 Then ThisLog2Ratio(index) = CSng(items(Indexes.Log2Ratio))
        Catch ex As Exception
            ThisLog2Ratio(index) = 0
        End Try
        Try
            If Indexes.SmoothSignal > -1 Then ThisSmoothSignal(index) = CSng(items(Indexes.SmoothSignal))
        Catch ex As Exception
            ThisSmoothSignal(index) = 2
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds each present array with NumberofAffects + NumberofUnaffects slots. With
    ''' KeepUnaffected, the last NumberofUnaffects old entries go to the tail and the affected slots
    ''' stay 0; otherwise the first NumberofAffects old entries are kept and the tail stays 0.
    ''' Example: 10 old samples, 3 affected and 2 unaffected, keeping unaffected: old 9 and 8 land
    ''' in slots 4 and 3, and slots 0 to 2 hold 0.
    ''' </summary>
    Friend Sub ResetArrays(ByVal NumberofAffects As Integer, ByVal NumberofUnaffects As Integer, ByVal KeepUnaffected As Boolean)
        Dim index, pos As Integer
        Dim CopyNumberState() As Integer
        Dim Log2Ratio() As Single
        Dim SmoothSignal() As Single

        ' The mask is cleared because the samples it was computed from have changed; SetMasks must
        ' run again to restore it.
        ThisCNStateMask = 2
        If Not ThisCNstate Is Nothing Then
            ReDim CopyNumberState(NumberofAffects + NumberofUnaffects - 1)
            If KeepUnaffected Then
                index = ThisCNstate.GetUpperBound(0)
                ' Walks backwards from the last new slot and the last old entry together, stopping
                ' at the first unaffected slot.
                For pos = NumberofAffects + NumberofUnaffects - 1 To NumberofAffects Step -1
                    CopyNumberState(pos) = ThisCNstate(index)
                    index -= 1
                Next
            Else
                For index = 0 To NumberofAffects - 1
                    CopyNumberState(index) = ThisCNstate(index)
                Next
            End If
            ThisCNstate = CopyNumberState
        End If

        If Not ThisLog2Ratio Is Nothing Then
            ReDim Log2Ratio(NumberofAffects + NumberofUnaffects - 1)
            If KeepUnaffected Then
                index = ThisLog2Ratio.GetUpperBound(0)
                For pos = NumberofAffects + NumberofUnaffects - 1 To NumberofAffects Step -1
                    Log2Ratio(pos) = ThisLog2Ratio(index)
                    index -= 1
                Next
            Else
                For index = 0 To NumberofAffects - 1
                    Log2Ratio(index) = ThisLog2Ratio(index)
                Next
            End If
            ThisLog2Ratio = Log2Ratio
        End If
        If Not ThisSmoothSignal Is Nothing Then
            ReDim SmoothSignal(NumberofAffects + NumberofUnaffects - 1)
            If KeepUnaffected Then
                index = ThisSmoothSignal.GetUpperBound(0)
                For pos = NumberofAffects + NumberofUnaffects - 1 To NumberofAffects Step -1
                    SmoothSignal(pos) = ThisSmoothSignal(index)
                    index -= 1
                Next
            Else
                For index = 0 To NumberofAffects - 1
                    SmoothSignal(index) = ThisSmoothSignal(index)
                Next
            End If
            ThisSmoothSignal = SmoothSignal
        End If
    End Sub

    Public ReadOnly Property IsASNP() As Boolean Implements Marker.IsASNP
        Get
            Return ThisIsASNP
        End Get
    End Property
    Public ReadOnly Property ProbeSet() As String Implements Marker.ProbeSet
        Get

            Return ThisProbeSet
        End Get
    End Property
    Public ReadOnly Property Chromosome() As Integer
        Get
            Return ThisChromosome
        End Get
    End Property

    Public ReadOnly Property ChromosomePosition() As Integer Implements Marker.ChromosomePosition
        Get
            Return ThisChromosomePosition
        End Get
    End Property
    Public ReadOnly Property CNStates() As Integer()
        Get
            Return ThisCNstate
        End Get
    End Property
    Public Function CNState(ByVal index As Integer) As Integer
        Return ThisCNstate(index)
    End Function
    Public ReadOnly Property Log2Ratios() As Single()
        Get
            Return ThisLog2Ratio
        End Get
    End Property
    ''' <summary>
    ''' Clamps the ratio to the range -4 to 4 for the caller; the array keeps the raw value, which
    ''' Log2Ratios returns unchanged.
    ''' </summary>
    Public Function Log2Ratio(ByVal index As Integer) As Single
        If ThisLog2Ratio(index) > 4 Then
            Return 4.0
        ElseIf ThisLog2Ratio(index) < -4 Then
            Return -4.0
        Else
            Return ThisLog2Ratio(index)
        End If
    End Function
    Public ReadOnly Property SmoothSignals() As Single()
        Get
            Return ThisSmoothSignal
        End Get
    End Property
    ''' <summary>
    ''' Clamps to 0 to 4, so a negative stored signal reads as 0.
    ''' </summary>
    Public Function SmoothSignal(ByVal index As Integer) As Single
        If ThisSmoothSignal(index) > 4 Then
            Return 4.0
        ElseIf ThisSmoothSignal(index) < 0 Then
            Return 0.0
        Else
            Return ThisSmoothSignal(index)
        End If
    End Function
    ''' <summary>
    ''' The mask takes the state of sample 0 only if that state is not 2, every affected sample
    ''' (indexes below NumberOfAffecteds) shares it and no later sample has it; otherwise the mask
    ''' is 2. With states 1,1,2,3 and two affected samples the mask is 1. With 1,1,1,2 the third
    ''' sample matches, so the mask is 2.
    ''' </summary>
    Public Sub SetMasks(ByVal NumberOfAffecteds As Integer)
        Dim index As Integer

        If ThisCNstate(0) = 2 Then
            ThisCNStateMask = 2
        Else
            ThisCNStateMask = ThisCNstate(0)
            For index = 1 To NumberOfAffecteds - 1
                If ThisCNStateMask <> ThisCNstate(index) Then
                    ThisCNStateMask = 2
                    Exit Sub
                End If
            Next
            For index = NumberOfAffecteds To ThisCNstate.GetUpperBound(0)
                If ThisCNStateMask = ThisCNstate(index) Then
                    ThisCNStateMask = 2
                    Exit Sub
                End If
            Next
        End If
    End Sub
    Public ReadOnly Property CNStateMask() As Integer
        Get
            Return ThisCNStateMask
        End Get
    End Property
    ''' <summary>
    ''' Count is the last sample index, not a count: each selected column writes Count + 1 values.
    ''' Options needs at least five entries, and entries 0 to 2 select state, ratio and signal,
    ''' whose arrays must exist.
    ''' </summary>
    Public Function WriteLine(ByVal Options() As Boolean, ByVal Count As Integer, ByVal AddSNPName As Boolean) As String Implements Marker.WriteLine
        Dim sb As System.Text.StringBuilder
        Dim index As Integer

        sb = New System.Text.StringBuilder
        If ThisChromosome < 23 Then
            sb.Append(ThisProbeSet + ControlChars.Tab + CStr(ThisChromosome) + ControlChars.Tab + ThisChromosomePosition.ToString())
        ElseIf ThisChromosome = 23 Then
            sb.Append(ThisProbeSet + ControlChars.Tab + "X" + ControlChars.Tab + ThisChromosomePosition.ToString())
        ElseIf ThisChromosome = 24 Then
            sb.Append(ThisProbeSet + ControlChars.Tab + "Y" + ControlChars.Tab + ThisChromosomePosition.ToString())
        End If
        If Options(0) Then
            For index = 0 To Count
                sb.Append(ControlChars.Tab + ThisCNstate(index).ToString())
            Next
        End If
        If Options(1) Then
            For index = 0 To Count
                sb.Append(ControlChars.Tab + ThisLog2Ratio(index).ToString())
            Next
        End If
        If Options(2) Then
            For index = 0 To Count
                sb.Append(ControlChars.Tab + ThisSmoothSignal(index).ToString())
            Next
        End If
        ' For markers that are not SNPs, columns 3 and 4 are filled with one dash per sample so
        ' the later columns stay aligned.
        If Not IsASNP Then
            If Options(3) Then
                For index = 0 To Count
                    sb.Append(ControlChars.Tab + "-")
                Next
            End If
            If Options(4) Then
                For index = 0 To Count
                    sb.Append(ControlChars.Tab + "-")
                Next
            End If
        End If
        ' When a name column is requested, this marker writes a single tilde in it.
        If AddSNPName Then
            sb.Append(ControlChars.Tab + "~")
        End If
        Return sb.ToString()
    End Function
End Class
