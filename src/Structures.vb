' Reads CCDS gene annotation files and supports drawing and searching their records. CCDSFields
' scans the header lines to find each column, and its Indices array is what the first CCDS
' constructor expects when it parses a data row; the second constructor merges two records. The
' comparer classes order records by start position or places by name ignoring case.
' CCDSSearchPlace compares a record with a bare position, so that a sorted list can be searched
' for the record spanning it. The Structures module holds the view kinds and the Fields column map
' used by the marker classes.
Imports System.IO

''' <summary>
''' Column indexes of a CCDS file, found by name in its header; a column that is never found keeps
''' index 0.
''' </summary>
Public Class CCDSFields
    Private chromosome As Integer
    Private gene As Integer
    Private gene_ID As Integer
    Private ccds_id As Integer
    Private Status As Integer
    Private strand As Integer
    Private cdsStart As Integer
    Private cdsEnd As Integer
    Private cdsLocation As Integer
    Private MatchType As Integer
    ''' <summary>
    ''' Sum of the bits of the columns found: each name adds its own power of two, from 1 to 512.
    ''' </summary>
    Private FieldCount As Integer

    Private TheFile As String

    ''' <summary>
    ''' Reads at most the first five lines and looks for the ten known column names in any of them. The
    ''' match ignores case because each line is lowercased first. A name found on a later line
    ''' replaces the index from an earlier one.
    ''' </summary>
    Public Sub New(ByVal ThisFile As String)
        Dim CCDSReader As StreamReader = Nothing
        Dim i, j As Integer
        Dim values(4) As String
        Dim splitLine() As String

        TheFile = ThisFile
        Try
            CCDSReader = New StreamReader(TheFile)
            ' ReadLine returns Nothing past the end of the file, so a short file still fills all
            ' five slots without error.
            For i = 0 To 4
                values(i) = CCDSReader.ReadLine()
            Next
            For i = 0 To values.GetUpperBound(0)
                ' A file of fewer lines leaves the rest Nothing.
                If values(i) Is Nothing Then Exit For
                splitLine = values(i).ToLower.Split(ControlChars.Tab)
                For j = 0 To splitLine.GetUpperBound(0)
                    If splitLine(j) = "#chromosome" Then
                        Me.chromosome = j
                        FieldCount += 1
                    ElseIf splitLine(j) = "gene" Then
                        Me.gene = j
                        FieldCount += 2
                    ElseIf splitLine(j) = "gene_id" Then
                        Me.gene_ID = j
                        FieldCount += 4
                    ElseIf splitLine(j) = "ccds_id" Then
                        Me.ccds_id = j
                        FieldCount += 8
                    ElseIf splitLine(j) = "ccds_status" Then
                        Me.Status = j
                        FieldCount += 16
                    ElseIf splitLine(j) = "cds_strand" Then
                        Me.strand = j
                        FieldCount += 32
                    ElseIf splitLine(j) = "cds_from" Then
                        Me.cdsStart = j
                        FieldCount += 64
                    ElseIf splitLine(j) = "cds_to" Then
                        Me.cdsEnd = j
                        FieldCount += 128
                    ElseIf splitLine(j) = "cds_locations" Then
                        Me.cdsLocation = j
                        FieldCount += 256
                    ElseIf splitLine(j) = "match_type" Then
                        Me.MatchType = j
                        FieldCount += 512
                    End If
                Next
            Next
        Catch ex As Exception
            ' Rethrows with the original stack trace, after the Finally block has closed the file.
            Throw
        Finally
            ' If the StreamReader constructor failed, the reader is still Nothing and Close
            ' throws; the inner Catch swallows that so the original error is the one that leaves
            ' the constructor.
            Try
                CCDSReader.Close()
            Catch inner As Exception

            End Try
        End Try
    End Sub
    Public ReadOnly Property ChromosomeField() As Integer
        Get
            Return chromosome
        End Get
    End Property
    Public ReadOnly Property ccdsStatusField() As Integer
        Get
            Return Status
        End Get
    End Property
    Public ReadOnly Property CurrentMatchType() As Integer
        Get
            Return MatchType
        End Get
    End Property
    ''' <summary>
    ''' 1023 is the sum of all ten bits, so this is true when each name was found once; a name found
    ''' on two lines adds its bit twice and changes the sum.
    ''' </summary>
    Public ReadOnly Property All_Fields() As Boolean
        Get
            Return (FieldCount = 1023)
        End Get
    End Property
    Public ReadOnly Property FileName() As String
        Get
            Return TheFile
        End Get
    End Property
    ''' <summary>
    ''' Entries follow the order the CCDS row constructor reads: chromosome, start, end, name, gene
    ''' id, CCDS id, strand, locations, match type. The status column is not included.
    ''' </summary>
    Public Function Indices() As Integer()
        Dim Result(8) As Integer

        Result(0) = chromosome
        Result(1) = cdsStart
        Result(2) = cdsEnd
        Result(3) = gene
        Result(4) = gene_ID
        Result(5) = ccds_id
        Result(6) = strand
        Result(7) = cdsLocation
        Result(8) = MatchType
        Return Result
    End Function

End Class

Public Class CCDS
    Private gChromosome, gCCDSStart, gCCDSEnd As Integer
    Private gName As String
    Private gGeneID As String
    Private gCCDS_ID As String
    Private gstrand As Boolean
    Private gCCDSLocation() As ProjectTypes.DNAFragment
    Private LocationString As String
    Private Reads As Collection
    Private mutations As Collection
    Private ExonSequences()() As Byte
    Private HasSequence As Boolean

    ''' <summary>
    ''' Reads one row of a CCDS file, with the columns in the order CCDSFields.Indices gives them.
    ''' The exons come from the locations column, written like [925941-926012, 930154-930335].
    ''' </summary>
    Public Sub New(ByVal fields() As String, ByVal indices() As Integer)
        ' X, Y and M are stored as 23, 24 and 25, the slots the loaders keep them in.
        Select Case fields(indices(0)).ToUpper
            Case "X"
                gChromosome = 23
            Case "Y"
                gChromosome = 24
            Case "M"
                gChromosome = 25
            Case Else
                gChromosome = CInt(fields(indices(0)))
        End Select
        gCCDSStart = CInt(fields(indices(1)))
        gCCDSEnd = CInt(fields(indices(2)))
        gName = fields(indices(3))
        gGeneID = fields(indices(4))
        gCCDS_ID = fields(indices(5))
        ' Strand is True only for a plus sign; any other text counts as the minus strand.
        gstrand = (fields(indices(6)) = "+")
        ' Example: [925941-926012, 930154-930335] loses its brackets and splits at the comma into
        ' two parts, giving fragments 925941-926012 and 930154-930335.
        Dim exons() As String = fields(indices(7)).Trim("["c, "]"c).Split(","c)
        ReDim gCCDSLocation(exons.GetUpperBound(0))
        For i As Integer = 0 To exons.GetUpperBound(0)
            Dim ends() As String = exons(i).Split("-"c)
            gCCDSLocation(i) = New ProjectTypes.DNAFragment(CInt(ends(0)), CInt(ends(1)))
        Next
    End Sub

    ''' <summary>
    ''' Merges two neighbouring records of one gene: the span covers both and the exons are those
    ''' of both.
    ''' </summary>
    Public Sub New(ByVal newer As CCDS, ByVal kept As CCDS)
        ' Chromosome, name, ids and strand come from newer; only the span and the exons combine
        ' both records.
        gChromosome = newer.gChromosome
        gCCDSStart = Math.Min(newer.gCCDSStart, kept.gCCDSStart)
        gCCDSEnd = Math.Max(newer.gCCDSEnd, kept.gCCDSEnd)
        gName = newer.gName
        gGeneID = newer.gGeneID
        gCCDS_ID = newer.gCCDS_ID
        gstrand = newer.gstrand
        ' Exons are concatenated with kept's first, without sorting or removing duplicates. With
        ' kept at 100-200 holding two exons and newer at 150-300 holding three, the result spans
        ' 100-300 with five exons.
        ReDim gCCDSLocation(kept.gCCDSLocation.Length + newer.gCCDSLocation.Length - 1)
        kept.gCCDSLocation.CopyTo(gCCDSLocation, 0)
        newer.gCCDSLocation.CopyTo(gCCDSLocation, kept.gCCDSLocation.Length)
    End Sub

    ''' <summary>
    ''' Maps a genomic position p to pixel 20 + (p - Offset.X) * scale and draws a 10-pixel-high bar
    ''' at Offset.Y. When the span is wider than 2 pixels, each exon is filled at least 1 pixel
    ''' wide, then the rectangle is reset to the full span before the black outline. Example: start
    ''' 1000, end 1500, Offset.X 900 and scale 0.01 give a 5-pixel bar starting at x 21.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal colour As Brush, ByVal scale As Single, ByVal Offset As Point)
        Dim CCDS As Rectangle
        Dim Length, Start, PLength As Integer

        Length = CInt((gCCDSEnd - gCCDSStart) * scale)
        Start = 20 + CInt((gCCDSStart - Offset.X) * scale)
        ' A zero width would draw nothing, so very short spans get one pixel.
        If Length = 0 Then Length = 1
        CCDS = New Rectangle(Start, Offset.Y, Length, 10)
        If Length > 2 Then
            For i As Integer = 0 To Me.gCCDSLocation.GetUpperBound(0)
                CCDS.X = 20 + CInt((gCCDSLocation(i).StartPoint - Offset.X) * scale)
                PLength = CInt((Me.gCCDSLocation(i).EndPoint - Me.gCCDSLocation(i).StartPoint) * scale)
                If PLength = 0 Then
                    CCDS.Width = 1
                Else
                    CCDS.Width = PLength
                End If
                g.FillRectangle(colour, CCDS)
            Next
            CCDS.Width = Length
            CCDS.X = Start
        End If
        g.DrawRectangle(Pens.Black, CCDS)
    End Sub

    Public ReadOnly Property Chromosome() As Integer
        Get
            Return gChromosome
        End Get
    End Property
    Public ReadOnly Property StartPlace() As Integer
        Get
            Return gCCDSStart
        End Get
    End Property
    Public ReadOnly Property EndPlace() As Integer
        Get
            Return Me.gCCDSEnd
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return Me.gName
        End Get
    End Property
    Public ReadOnly Property GeneID() As String
        Get
            Return Me.gGeneID
        End Get
    End Property
    Public ReadOnly Property Strand() As Boolean
        Get
            Return Me.gstrand
        End Get
    End Property
    Friend Function CCDSLocations() As ProjectTypes.DNAFragment()
        Return Me.gCCDSLocation
    End Function

End Class

Public Class ArrayCCDSPlace
    Private iPlace As Integer
    Private sName As String

    Public Sub New(ByVal Place As Integer, ByVal Name As String)
        iPlace = Place
        sName = Name
    End Sub
    Public ReadOnly Property Name() As String
        Get
            Return sName
        End Get
    End Property

End Class
Public Class CCDSIndexSort
    Implements System.Collections.IComparer

    ''' <summary>
    ''' Orders places by name ignoring case; Nothing sorts before any place.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim CCDSplaceX, CCDSplaceY As ArrayCCDSPlace

        CCDSplaceX = CType(x, ArrayCCDSPlace)
        CCDSplaceY = CType(y, ArrayCCDSPlace)
        If CCDSplaceX Is Nothing OrElse CCDSplaceY Is Nothing Then
            If CCDSplaceY IsNot Nothing Then Return -1
            If CCDSplaceX IsNot Nothing Then Return 1
            Return 0
        Else
            If CCDSplaceX.Name.ToLower > CCDSplaceY.Name.ToLower Then
                Return 1
            ElseIf CCDSplaceX.Name.ToLower < CCDSplaceY.Name.ToLower Then
                Return -1
            Else
                Return 0
            End If
        End If
    End Function
End Class

Public Class CCDSSort
    Implements System.Collections.IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim CCDSE1 As CCDS
        Dim CCDSE2 As CCDS

        CCDSE1 = CType(x, CCDS)
        CCDSE2 = CType(y, CCDS)
        If CCDSE1 Is Nothing OrElse CCDSE2 Is Nothing Then
            If CCDSE2 IsNot Nothing Then Return -1
            If CCDSE1 IsNot Nothing Then Return 1
            Return 0
        Else
            ' Orders records by start position; the sign of the difference is the result.
            Return CCDSE1.StartPlace - CCDSE2.StartPlace
        End If
    End Function
End Class
Public Class CCDSSearchPlace
    Implements System.Collections.IComparer

    ''' <summary>
    ''' Compares a record x with a bare position y: 0 when the position lies in the record's
    ''' inclusive span, 1 when the record starts after it, and -1 when it ends before it. For span
    ''' 100-200, positions 100 and 200 give 0, 50 gives 1 and 250 gives -1. When only one argument
    ''' is Nothing, a non-Nothing x sorts first.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim CCDSE1 As CCDS
        Dim Place As Integer

        If y Is Nothing OrElse x Is Nothing Then
            If x IsNot Nothing Then Return -1
            If y IsNot Nothing Then Return 1
            Return 0
        End If
        CCDSE1 = CType(x, CCDS)
        Place = CInt(y)
        If CCDSE1.StartPlace <= Place And CCDSE1.EndPlace >= Place Then
            Return 0
        ElseIf CCDSE1.StartPlace > Place Then
            Return 1
        ElseIf CCDSE1.EndPlace < Place Then
            Return -1
        End If
        Return 0
    End Function
End Class
Module Structures
    ''' <summary>
    ''' NotSet is 0, so an unassigned ViewType reads as NotSet.
    ''' </summary>
    Public Enum ViewType
        CNState = 1
        Log2Ratio = 2
        LOH = 3
        SmoothSignal = 4
        AlleleDifference = 5
        NotSet = 0
    End Enum

    ''' <summary>
    ''' Column indexes of a marker file, with -1 meaning the column is absent.
    ''' </summary>
    Public Structure Fields
        Dim success As Boolean
        Dim HasSNPs As Boolean
        Dim probeset As Int32
        Dim chromosome As Int32
        Dim ChromosomePosition As Int32
        Dim CNstate As Int32
        Dim Log2Ratio As Int32
        Dim SmoothSignal As Int32
        Dim LOH As Int32
        Dim AlleleDifference As Int32
        Dim RSName As Int32

        ''' <summary>
        ''' Marks every optional column absent; the CNV constructors test each one for -1 before
        ''' sizing an array. Without this call, the structure's zero defaults would point all of
        ''' them at column 0. Probe set, chromosome and position are not reset, so they must always
        ''' be set.
        ''' </summary>
        Sub SetValues()

            CNstate = -1
            Log2Ratio = -1
            SmoothSignal = -1
            LOH = -1
            AlleleDifference = -1
            RSName = -1

        End Sub

    End Structure
End Module
