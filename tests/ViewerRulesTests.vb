Imports CNVviewer.Tests.ViewerWindowTests

''' <summary>
''' The rules that the viewer's jobs rest on: the mapping between pixels and positions, the
''' searches at a region's ends, the exported columns and the lookups of the annotation rows.
''' </summary>
Public Class ViewerRulesTests

    <Fact>
    Public Sub TheSelectionIsMappedWithTheSpanItWasDrawnWith()
        Using window As CNVViewerWindow = Viewer(Family())
            ' Chromosome X on its own 140 Mb span, selected from 60 Mb to the end.
            Combo(window, "cboChromosome").SelectedIndex = 22
            Check(window, "chkFullSpan", False)
            Drag(window, X(window, 60000000, 140000000), Plot(window).Width - 29)
            Check(window, "chkCNState")
            Dim file As String = Path.Combine(NewFolder(), "region.txt")
            Answering(Sub() Click(window, "btnExport_Click"), file)
            Assert.Equal({"SNP_A-0201", "CN_0202"}, IO.File.ReadAllLines(file).Skip(2).Select(Function(row) row.Split(vbTab(0))(0)))

            DirectCast(Find(window, "btnZoom"), Button).PerformClick()
            Dim scale As Single = CSng((Plot(window).Width - 50) / 140000000)
            Dim start As Integer = CInt((X(window, 60000000, 140000000) - 20) / scale)
            Assert.StartsWith(String.Format(Globalization.CultureInfo.InvariantCulture, "Interval starts at {0:N0} bp", start), Find(window, "lblRegion").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ARegionIncludesTheMarkersAtItsEnds()
        Using window As CNVViewerWindow = Viewer(Family())
            SetField(window, "IsZoomed", True)
            ' SNP_A-0001 at 50 Mb and SNP_A-0002 at 150 Mb, both state 1 for the first affected.
            Invoke(window, "CNState", 50000000, 150000000)
            Assert.Equal(Red, Pixel(window, 20, Y(window, 0, 1)))
            Assert.Equal(Red, Pixel(window, Plot(window).Width - 30, Y(window, 0, 1)))
            ' A region before every marker draws none.
            Invoke(window, "CNState", 0, 500000)
            Assert.DoesNotContain(Red, AllPixels(Plot(window).Image))
        End Using
    End Sub

    <Fact>
    Public Sub ExportedRowsFillTheColumnsThatAMarkerLacks()
        Dim chrX() As CNV = Markers(Family(), 23)
        Dim all() As Boolean = {True, True, True, True, True}
        Assert.Equal(String.Join(vbTab, "CN_0201", "X", "5000000", "2", "2", "2", "0.05", "0.05", "0.05", "2", "2", "2", "-", "-", "-", "-", "-", "-", "~"), chrX(0).WriteLine(all, 2, True))
        Assert.Equal(String.Join(vbTab, "SNP_A-0201", "X", "70000000", "2", "2", "2", "0.05", "0.05", "0.05", "2", "2", "2", "0", "0", "0", "0.4", "0.4", "0.4", "~"), DirectCast(chrX(1), SNP).WriteLine(all, 2, True))
    End Sub

    <Fact>
    Public Sub WithCNVsOnlyTheSNPFieldsAreNotExported()
        Using window As CNVViewerWindow = Viewer(Family())
            Drag(window, 120, 220)
            Check(window, "chkLOH")
            Assert.True(Find(window, "btnExport").Enabled)
            Check(window, "rdoCNVOnly")
            Assert.Equal({False, False, False, False, False}, Invoke(window, "FieldsToWrite"))
            Answering(Sub() Click(window, "btnExport_Click"))
            Assert.Equal({"Please select the fields to export from the 'Export options' panel."}, Messages)
        End Using
    End Sub

    <Fact>
    Public Sub TheAnnotationLookupsHoldBothEndsOfAFeature()
        Dim main As CNViewerData = Family(annotated:=True)
        ' GENEB, 60 to 80 Mb, and band p13, 30 to 125 Mb.
        Dim gene As CCDS = DirectCast(GetField(main, "CCDSMinimumSet"), CCDS()())(1)(1)
        Assert.Equal({1, 0, 0, -1}, {59999999, 60000000, 80000000, 80000001}.Select(Function(place) New CCDSSearchPlace().Compare(gene, place)))
        Dim band As Cytogenetic = DirectCast(GetField(main, "CytoBands"), Cytogenetic()())(1)(1)
        Assert.Equal({1, 0, 0, -1}, {29999999, 30000000, 125000000, 125000001}.Select(Function(place) New CytoSearchPlace().Compare(band, place)))
    End Sub
End Class
