''' <summary>
''' The rules that loading the copy-number files rests on: the columns found, the values read
''' and clamped, the masks and the resizing of the per-individual arrays.
''' </summary>
Public Class LoadingRulesTests
    ''' <summary>
    ''' Joined between columns to build the tab-separated rows that the loader reads.
    ''' </summary>
    Private Shared ReadOnly Tab As String = vbTab

    ''' <summary>
    ''' Writes a line starting with #, then a header of the given columns, then one data row, and
    ''' returns the object that GetFields makes of that file. The window is disposed once it has
    ''' answered.
    ''' </summary>
    Private Shared Function Fields(ByVal ParamArray columns() As String) As Object
        Using main As New CNViewerData()
            Return Invoke(main, "GetFields", Written("#preamble", String.Join(Tab, columns), "row"))
        End Using
    End Function

    <Fact>
    Public Sub GetFieldsNeedsEachIdentityColumnOnce()
        ' Without a Chromosome column the fields fail. With both Position and Chromosomal Position
        ' they fail too, so each identity column must be found exactly once.
        Assert.False(CBool(GetField(Fields("ProbeSet", "Position", "CNState"), "success")))
        Assert.False(CBool(GetField(Fields("ProbeSet", "Chromosome", "Position", "Chromosomal Position"), "success")))

        Dim cnOnly As Object = Fields("ProbeSet", "Chromosome", "Chromosomal Position", "CNState")
        Assert.True(CBool(GetField(cnOnly, "success")))
        Assert.False(CBool(GetField(cnOnly, "HasSNPs")))
        ' The values are zero-based column numbers, and -1 marks a column that is absent. Here
        ' only CNState, the fourth column, is found.
        Assert.Equal({3, -1, -1, -1, -1, -1}, {"CNstate", "Log2Ratio", "SmoothSignal", "LOH", "AlleleDifference", "RSName"}.Select(Function(name) CInt(GetField(cnOnly, name))))

        Dim withSNPs As Object = Fields("chromosome", "probeset", "position", "dbSNP RS ID")
        Assert.True(CBool(GetField(withSNPs, "HasSNPs")))
        ' Header names match whatever their case, and a dbSNP RS ID column sets HasSNPs. The
        ' numbers follow the file's own column order.
        Assert.Equal({1, 0, 2, 3}, {"probeset", "chromosome", "ChromosomePosition", "RSName"}.Select(Function(name) CInt(GetField(withSNPs, name))))
    End Sub

    <Fact>
    Public Sub UnreadableValuesTakeDefaultsAndReadValuesAreClamped()
        ' CN_1 holds unreadable or empty values, the SNP rows hold values beyond the display
        ' ranges, and the last empty line must not become a marker.
        Dim file As String = Written(String.Join(Tab, "ProbeSet", "Chromosome", "Position", "CNState", "Log2Ratio", "SmoothSignal", "LOH", "Allele Difference", "dbSNP RS ID"),
                                     String.Join(Tab, "CN_1", "1", "100", "x", "x", "x", "", "", ""),
                                     String.Join(Tab, "SNP_1", "1", "200", "2", "9", "-1", "null", "5", "rs1"),
                                     String.Join(Tab, "SNP_2", "1", "300", "2", "-9", "7", "abc", "-7", ""),
                                     "")
        Dim chr1() As CNV = Markers(Analysed({file}, Nothing), 1)
        ' Unreadable numbers take defaults: CN state 2, log ratio 0, smooth signal 2.
        Assert.Equal({2.0F, 0.0F, 2.0F}, {chr1(0).CNState(0), chr1(0).Log2Ratio(0), chr1(0).SmoothSignal(0)})

        Dim high As SNP = DirectCast(chr1(1), SNP), low As SNP = DirectCast(chr1(2), SNP)
        ' The plural arrays keep the value read, 9 and -9, while the singular ones clamp it to
        ' plus or minus 4.
        Assert.Equal({9.0F, 4.0F, -9.0F, -4.0F}, {high.Log2Ratios(0), high.Log2Ratio(0), low.Log2Ratios(0), low.Log2Ratio(0)})
        ' Smooth signal is clamped into 0 to 4, so -1 reads as 0 and 7 as 4.
        Assert.Equal({0.0F, 4.0F}, {high.SmoothSignal(0), low.SmoothSignal(0)})
        ' "null" leaves the call unset; an unreadable one is stored as 2 and read as 1.
        Assert.Equal({0, 2, 1}, {high.LOHs(0), low.LOHs(0), low.LOH(0)})
        ' Allele difference 5 is stored as 3 and read as 2.95; -7 is stored and read as -3.
        Assert.Equal({3.0F, 2.95F, -3.0F}, {high.AlleleDifferences(0), high.AlleleDifference(0), low.AlleleDifference(0)})
    End Sub

    <Fact>
    Public Sub MasksKeepOnlyAStateSharedByEveryAffectedAndNoUnaffected()
        Dim main As CNViewerData = Family()
        Dim chr1() As CNV = Markers(main, 1)
        ' CN_0002: 1, 1 and 2; SNP_A-0002: 1, 1 and 1; CN_0003: 2, 3 and 3; CN_0101: 3, 3 and 2.
        Assert.Equal({1, 2, 2, 3}, {chr1(2).CNStateMask, chr1(3).CNStateMask, chr1(4).CNStateMask, Markers(main, 2)(0).CNStateMask})
        ' LOH of SNP_A-0001: 1, 1 and 0; of SNP_A-0002: 0, 0 and 0.
        Assert.Equal({1, 0}, {DirectCast(chr1(1), SNP).LOHMask, DirectCast(chr1(3), SNP).LOHMask})
    End Sub

    <Fact>
    Public Sub ResetArraysKeepsTheUnaffectedTailOrTheAffectedHead()
        Dim chr1() As CNV = Markers(Family(), 1)
        Invoke(chr1(2), "ResetArrays", 2, 2, True)
        Assert.Equal({0, 0, 1, 2}, chr1(2).CNStates)

        Dim snp As SNP = DirectCast(chr1(1), SNP)
        Invoke(snp, "ResetArrays", 2, 2, False)
        Assert.Equal({1, 1, 0, 0}, snp.CNStates)
        Assert.Equal({1, 1, 0, 0}, snp.LOHs)
    End Sub
End Class
