''' <summary>
''' Holds shared text labels, such as "CN state" and "Log(2) ratio", and fixed integer lengths, all
''' compile-time constants usable across the project.
''' </summary>
Module Constants
    Public Const CNState = "CN state"
    Public Const LOH = "LOH"
    Public Const Log2Ratio = "Log(2) ratio"
    Public Const SmoothSignal = "Smooth signal"
    Public Const AlleleDiference = "Allele diference"

    Public Const Readlength As Integer = 100
    Public Const Flanking As Integer = 50
    Public Const StartOfORF As Integer = 50
    Public Const EndOfORF As Integer = 101

End Module
