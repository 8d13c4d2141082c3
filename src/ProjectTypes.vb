' Shared enums and two coordinate structures. DNAFragment is a start and end span. DNARegion adds
' a chromosome and can be parsed from text. The two differ in how they count length, and each has
' equality operators that compare its fields by value.
Imports System
Friend Module ProjectTypes

    ''' <summary>
    ''' Each letter's value is its ASCII code (A=65, T=84), so a character converts directly; Notset
    ''' and Firstbase share 64, one below 'A', and Last equals y, bounding the range.
    ''' </summary>
    Public Enum Nucleotide
        Notset = 64
        Firstbase = 64
        A = 65
        C = 67
        G = 71
        K = 75
        M = 77
        N = 78
        R = 82
        S = 83
        T = 84
        W = 87
        y = 89
        Last = 89
    End Enum

    Public Enum RelativePosition
        NotSet = 0
        Before = 1
        InMe = 2
        After = 3
    End Enum

    Public Enum Feature
        NotSet = 0
        GeneForward = 3 ' Do not move these
        GeneReverse = 4
    End Enum

    ' Define data structures
    Friend Structure DNAFragment


        Friend StartPoint As Integer
        Friend EndPoint As Integer
        Friend Sub New(ByVal TheStartPoint As Integer, ByVal TheEndPoint As Integer)

            MyClass.StartPoint = TheStartPoint
            MyClass.EndPoint = TheEndPoint

        End Sub

        Friend ReadOnly Property Length() As Integer
            Get
                ' Counts both ends inclusively: start 10, end 19 gives 10.
                Return EndPoint + 1 - StartPoint
            End Get
        End Property

        Public Shared Operator =(ByVal ThisFragment As DNAFragment, ByVal ThatFragment As DNAFragment) As Boolean

            ' Equality compares the coordinates only, so two separately built fragments with the
            ' same start and end are equal.
            If ThisFragment.StartPoint = ThatFragment.StartPoint AndAlso ThisFragment.EndPoint = ThatFragment.EndPoint Then

                Return True

            Else

                Return False

            End If

        End Operator

        Public Shared Operator <>(ByVal ThisFragment As DNAFragment, ByVal ThatFragment As DNAFragment) As Boolean

            Return (Not (ThisFragment = ThatFragment))

        End Operator

    End Structure

    Friend Structure DNARegion

        Friend StartPoint As Integer
        Friend EndPoint As Integer
        Friend Chromosome As Integer

        ''' <summary>
        ''' Expects "chromosome:start:end", so "3:100:200" gives chromosome 3, start 100, end 200.
        ''' Fewer than three parts makes TempValue(2) out of range, and any non-numeric part makes
        ''' CInt throw.
        ''' </summary>
        Friend Sub New(ByVal Data As String)

            Dim TempValue As String() = Data.Split(CChar(":"))
            Chromosome = CInt(TempValue(0))
            StartPoint = CInt(TempValue(1))
            EndPoint = CInt(TempValue(2))

        End Sub

        Friend Sub New(ByVal TheChromosome As Integer, ByVal TheStartPoint As Integer, ByVal TheEndPoint As Integer)

            MyClass.StartPoint = TheStartPoint
            MyClass.EndPoint = TheEndPoint
            MyClass.Chromosome = TheChromosome

        End Sub

        Friend ReadOnly Property Length() As Integer
            Get
                ' Unlike DNAFragment.Length, the end is excluded: 100 to 200 gives 100.
                Return EndPoint - StartPoint
            End Get
        End Property

        Public Shared Operator =(ByVal ThisFragment As DNARegion, ByVal ThatFragment As DNARegion) As Boolean

            ' Regions on different chromosomes are never equal, even when their coordinates match.
            If ThisFragment.Chromosome = ThatFragment.Chromosome Then
                If ThisFragment.StartPoint = ThatFragment.StartPoint AndAlso ThisFragment.EndPoint = ThatFragment.EndPoint Then

                    Return True

                Else

                    Return False

                End If
            Else
                Return False
            End If

        End Operator

        Public Shared Operator <>(ByVal ThisFragment As DNARegion, ByVal ThatFragment As DNARegion) As Boolean

            Return (Not (ThisFragment = ThatFragment))

        End Operator

    End Structure

End Module
