''' <summary>
''' The viewer window's jobs, each driven through its own controls and handlers on a window built
''' as btnAnalyse_Click builds it, and read off the plot that it draws.
''' </summary>
Public Class ViewerWindowTests
    ''' <summary>
    ''' Held as ARGB integers so they compare directly with GetPixel(...).ToArgb().
    ''' </summary>
    Friend Shared ReadOnly Red As Integer = Color.Red.ToArgb(), Black As Integer = Color.Black.ToArgb()
    Friend Shared ReadOnly Green As Integer = Color.Green.ToArgb(), Orange As Integer = Color.Orange.ToArgb()
    ''' <summary>The last marker of chromosome 1, the span that every chromosome is drawn on at first.</summary>
    Friend Const Chr1Span As Integer = 200000000

    ''' <summary>
    ''' p1 is the picture box that every plot is drawn in.
    ''' </summary>
    Friend Shared Function Plot(ByVal window As Form) As PictureBox
        Return DirectCast(Find(window, "p1"), PictureBox)
    End Function

    ''' <summary>The plot's x for a position: it runs from x 20 over p1.Width - 50 pixels.</summary>
    Friend Shared Function X(ByVal window As Form, ByVal position As Integer, Optional ByVal span As Integer = Chr1Span, Optional ByVal start As Integer = 0) As Integer
        ' For example, a width of 650 gives 600 pixels over 200 Mb, so 50 Mb lands at 20 + 150 =
        ' 170.
        Dim scale As Single = CSng((Plot(window).Width - 50) / span)
        Return CInt(20 + scale * (position - start))
    End Function

    ''' <summary>
    ''' The y of a CN state in a panel: the panels, from y 10, share p1.Height less the reserve
    ''' below them, and state 2 is the middle of each.
    ''' </summary>
    Friend Shared Function Y(ByVal window As Form, ByVal panel As Integer, ByVal state As Integer, Optional ByVal reserve As Integer = 40, Optional ByVal panels As Integer = 2) As Integer
        ' With a height of 440, the default reserve and two panels, each panel is 200 high. State
        ' 2 in panel 0 is at 110 and state 3 at 110 - 33.3, which rounds to 77.
        Dim height As Integer = (Plot(window).Height - reserve) \ panels
        Return CInt(10 + height \ 2 + panel * height - CSng(height / 6) * (state - 2))
    End Function

    Friend Shared Function Pixel(ByVal window As Form, ByVal atX As Integer, ByVal atY As Integer) As Integer
        ' Reads the drawn image, not the screen, so the window never needs to be visible.
        Return DirectCast(Plot(window).Image, Bitmap).GetPixel(atX, atY).ToArgb()
    End Function

    Friend Shared Function AllPixels(ByVal image As Image) As HashSet(Of Integer)
        Dim plotted As Bitmap = DirectCast(image, Bitmap)
        Dim colours As New HashSet(Of Integer)
        ' Collects every colour in the image, so a test can show that a colour was not drawn
        ' anywhere.
        For across As Integer = 0 To plotted.Width - 1
            For down As Integer = 0 To plotted.Height - 1
                colours.Add(plotted.GetPixel(across, down).ToArgb())
            Next
        Next
        Return colours
    End Function

    Friend Shared Sub Drag(ByVal window As Form, ByVal fromX As Integer, ByVal toX As Integer)
        ' Calls the mouse handlers directly at y 30, in the order a real drag raises them.
        Invoke(window, "p1_MouseDown", Plot(window), New MouseEventArgs(MouseButtons.Left, 1, fromX, 30, 0))
        Invoke(window, "p1_MouseMove", Plot(window), New MouseEventArgs(MouseButtons.Left, 0, toX, 30, 0))
        Invoke(window, "p1_MouseUp", Plot(window), New MouseEventArgs(MouseButtons.Left, 1, toX, 30, 0))
    End Sub

    ''' <summary>Sets a check box, or clicks a radio button as a user does.</summary>
    Friend Shared Sub Check(ByVal window As Form, ByVal name As String, Optional ByVal value As Boolean = True)
        Dim box As Control = Find(window, name)
        ' A radio button is clicked rather than set, so its handler runs as it does for a user.
        If TypeOf box Is RadioButton Then
            DirectCast(box, RadioButton).PerformClick()
        Else
            DirectCast(box, CheckBox).Checked = value
        End If
    End Sub

    Friend Shared Function Combo(ByVal window As Form, ByVal name As String) As ComboBox
        Return DirectCast(Find(window, name), ComboBox)
    End Function

    <Fact>
    Public Sub ChoosingAChromosomePlotsItsMarkers()
        Using window As CNVViewerWindow = Viewer(Family())
            ' Index 1 is chromosome 2.
            Combo(window, "cboChromosome").SelectedIndex = 1
            ' CN_0101 at 2 Mb: state 3 for the first affected, the overlay, and 2 for the unaffected.
            Assert.Equal(Red, Pixel(window, X(window, 2000000), Y(window, 0, 3)))
            Assert.Equal(Black, Pixel(window, X(window, 2000000), Y(window, 1, 2)))
            ' At first every chromosome is drawn on the span of chromosome 1, 200 Mb.
            Assert.Equal("Interval starts at 0 bp and ends at 200,000,000 bp", Find(window, "lblRegion").Text)
            Assert.Equal("CNVviewer: Chromosome 2", window.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheViewsOfferWhatTheFilesHoldAndToggle()
        Using window As CNVViewerWindow = Viewer(Family())
            ' The views on offer follow the columns in the files; the label is spelled as the
            ' program spells it.
            Assert.Equal({"CN state", "Log(2) ratio", "Smooth signal", "LOH", "Allele diference"}, Combo(window, "cboPrimaryView").Items.Cast(Of String)())
            Dim toggle As Button = DirectCast(Find(window, "btnToggle"), Button)
            ' Toggle stays disabled until a secondary view is chosen.
            Assert.False(toggle.Enabled)
            Combo(window, "cboSecondaryView").SelectedIndex = 1
            Assert.True(toggle.Enabled)
            Assert.Equal("Log(2) ratio", Find(window, "GroupBox2").Text)
            ' CN_0101's log ratio of 0.6 on the eight steps of the log ratio scale.
            Combo(window, "cboChromosome").SelectedIndex = 1
            ' On the log ratio scale each unit is an eighth of the panel, so 0.6 is 0.6 of that
            ' above the middle.
            Dim height As Integer = (Plot(window).Height - 40) \ 2
            Assert.Equal(Red, Pixel(window, X(window, 2000000), 10 + height \ 2 - CInt(CSng(height / 8) * 0.6F)))
            toggle.PerformClick()
            ' Toggling swaps the views, so the group box now names the CN state.
            Assert.Equal("CN State", Find(window, "GroupBox2").Text)

            ' SNP_A-0001's allele difference of 1.6, on chromosome 1, between the lines labelled 2 and 1.
            Combo(window, "cboChromosome").SelectedIndex = 0
            Combo(window, "cboPrimaryView").SelectedIndex = 4
            ' getLabels gives the scale labels of the current view. The line of the label at index
            ' n is drawn at height times (n + 1) over 6.
            Dim labels() As String = DirectCast(Invoke(window, "getLabels", GetField(window, "ThisView")), String())
            Dim lineY As Func(Of String, Integer) = Function(label) 10 + height * (Array.IndexOf(labels, label) + 1) \ 6
            Dim pointY As Integer = 10 + height \ 2 - CInt(CSng(height / 6) * 1.6F)
            Assert.Equal(Red, Pixel(window, X(window, 50000000), pointY))
            ' 1.6 lies between the lines labelled 2 and 1, so the point falls between them.
            Assert.InRange(pointY, lineY(" 2"), lineY(" 1"))
        End Using

        ' A file with only CN state and log ratio columns.
        Dim file As String = Written(String.Join(vbTab, "ProbeSet", "Chromosome", "Position", "CNState", "Log2Ratio"), String.Join(vbTab, "CN_1", "1", "100", "2", "0.1"))
        Using window As CNVViewerWindow = Viewer(Analysed({file}, Nothing))
            ' Only the views that the file's columns support are offered.
            Assert.Equal({"CN state", "Log(2) ratio"}, Combo(window, "cboPrimaryView").Items.Cast(Of String)())
            Drag(window, 120, 140)
            ' The export boxes follow the columns too: log ratio can be exported, smooth signal
            ' cannot.
            Assert.True(Find(window, "chkLogRatio").Enabled)
            Assert.False(Find(window, "chkSmoothSignal").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TheDataOptionsChooseWhichMarkersArePlotted()
        Using window As CNVViewerWindow = Viewer(Family())
            ' SNP_A-0001 at 50 Mb and CN_0002 at 100 Mb, both state 1 for the first affected; a
            ' selection enables the export boxes.
            Drag(window, 120, 140)
            Check(window, "rdoCNVOnly")
            ' CNV only hides the SNP at 50 Mb and disables the SNP-only export fields.
            Assert.NotEqual(Red, Pixel(window, X(window, 50000000), Y(window, 0, 1)))
            Assert.Equal(Red, Pixel(window, X(window, 100000000), Y(window, 0, 1)))
            Assert.False(Find(window, "chkLOH").Enabled)
            Assert.False(Find(window, "chkAlleleDifference").Enabled)

            Check(window, "rdoSNPsOnly")
            Assert.Equal(Red, Pixel(window, X(window, 50000000), Y(window, 0, 1)))
            ' SNPs only does the reverse: the CN marker at 100 Mb disappears and LOH export is
            ' enabled.
            Assert.NotEqual(Red, Pixel(window, X(window, 100000000), Y(window, 0, 1)))
            Assert.True(Find(window, "chkLOH").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TheOverlayDrawsTheChosenIndividualOrTheLinkedMarkersInColour()
        Using window As CNVViewerWindow = Viewer(Family())
            Dim files As ComboBox = Combo(window, "cboFiles")
            ' CN_0003 at 200 Mb: state 2 for the first affected and 3 for the second.
            files.SelectedIndex = 1
            Combo(window, "cboColour").SelectedIndex = 1
            Assert.Equal(Color.Blue.ToArgb(), Pixel(window, X(window, 200000000), Y(window, 0, 3)))
            ' The first affected's state 2 stays black where the overlay does not cover it.
            Assert.Equal(Black, Pixel(window, X(window, 200000000), Y(window, 0, 2)))

            files.SelectedIndex = files.Items.IndexOf("None")
            ' Choosing None removes the overlay everywhere.
            Assert.DoesNotContain(Color.Blue.ToArgb(), AllPixels(Plot(window).Image))

            ' CN_0002 at 100 Mb is state 1 in both affecteds and 2 in the unaffected.
            files.SelectedIndex = files.Items.IndexOf("Show linked")
            ' Show linked colours the markers that the mask keeps, here CN_0002 at state 1.
            Assert.Equal(Color.Blue.ToArgb(), Pixel(window, X(window, 100000000), Y(window, 0, 1)))
            Check(window, "chkSeparatePanel")
            ' A separate panel adds a third panel, so each panel gets a third of the height, and
            ' the linked markers go in the first.
            Assert.Equal(Color.Blue.ToArgb(), Pixel(window, X(window, 100000000), Y(window, 0, 1, panels:=3)))
            Assert.Equal(Black, Pixel(window, X(window, 100000000), Y(window, 1, 1, panels:=3)))
        End Using
    End Sub

    <Fact>
    Public Sub DraggingSelectsARegionToZoomInAndPan()
        Using window As CNVViewerWindow = Viewer(Family())
            ' The drag from x 120 to 220 selects a region and enables the export options.
            Drag(window, 120, 220)
            Assert.True(Find(window, "gpExportOptions").Enabled)
            Assert.Equal(Red, Pixel(window, 120, 30))
            ' The selection lines go only on the shown image; GlobalBTM, the stored plot, stays
            ' unmarked.
            Assert.NotEqual(Red, DirectCast(GetField(window, "GlobalBTM"), Bitmap).GetPixel(120, 30).ToArgb())

            Dim zoom As Button = DirectCast(Find(window, "btnZoom"), Button)
            zoom.PerformClick()
            Assert.Equal("Zoom out", zoom.Text)
            Dim scale As Single = CSng((Plot(window).Width - 50) / Chr1Span)
            ' The zoomed interval maps x 120 and 220 back to positions, 100 and 200 pixels after
            ' the plot's left edge at x 20.
            Assert.Equal(String.Format(Globalization.CultureInfo.InvariantCulture, "Interval starts at {0:N0} bp and ends at {1:N0} bp", CInt(100 / scale), CInt(200 / scale)), Find(window, "lblRegion").Text)

            Dim right As Button = DirectCast(Find(window, "btnRight"), Button)
            right.PerformClick()
            ' Each pan right moves both ends 90 pixels, so 120 and 220 become 210 and 310.
            Assert.Equal({210, 310}, {GetField(window, "MouseDownHere"), GetField(window, "MouseUpHere")})
            ' Right is disabled once the region reaches the right edge.
            Do While right.Enabled
                right.PerformClick()
            Loop
            ' The last step stops the end at p1.Width - 29, with the start 90 pixels before it.
            Assert.Equal({Plot(window).Width - 29 - 90, Plot(window).Width - 29}, {GetField(window, "MouseDownHere"), GetField(window, "MouseUpHere")})

            ' A new click while zoomed in zooms back out.
            Invoke(window, "p1_MouseDown", Plot(window), New MouseEventArgs(MouseButtons.Left, 1, 300, 30, 0))
            Assert.Equal("Zoom in", zoom.Text)
            Combo(window, "cboChromosome").SelectedIndex = 1
            ' Changing chromosome clears the selection, marked by -1, and disables export again.
            Assert.Equal(-1, GetField(window, "MouseDownHere"))
            Assert.False(Find(window, "gpExportOptions").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ScaleToChromosome1DrawsEveryChromosomeOnItsSpan()
        Using window As CNVViewerWindow = Viewer(Family())
            ' Chromosome 2, whose last marker is at 180 Mb.
            Combo(window, "cboChromosome").SelectedIndex = 1
            ' CN_0102, the last marker of chromosome 2, at 180 Mb and state 2 for the unaffected.
            Assert.Equal(Black, Pixel(window, X(window, 180000000), Y(window, 1, 2)))
            Check(window, "chkFullSpan", False)
            ' Without the full span, the chromosome is drawn over its own 180 Mb, so its last
            ' marker reaches the right end of the plot.
            Assert.Equal(Black, Pixel(window, X(window, 180000000, 180000000), Y(window, 1, 2)))
            Assert.Equal("Interval starts at 0 bp and ends at 180,000,000 bp", Find(window, "lblRegion").Text)
        End Using
    End Sub

    Private Shared Sub Hover(ByVal window As Form, ByVal atX As Integer, ByVal atY As Integer)
        ' Moving with no button pressed only hovers, which names the feature under the pointer.
        Invoke(window, "p1_MouseMove", Plot(window), New MouseEventArgs(MouseButtons.None, 0, atX, atY, 0))
    End Sub

    <Fact>
    Public Sub TheAnnotationRowsDrawAndNameTheGenesAndBands()
        Using window As CNVViewerWindow = Viewer(Family(annotated:=True))
            ' The annotation rows sit below the panels, so they are found from the plot's bottom
            ' edge.
            Dim bottom As Integer = Plot(window).Height
            ' GENEA's last record, 120 to 130 Mb, forward; GENEB, 60 to 80 Mb with an exon from 60
            ' to 62 Mb, reverse.
            Assert.Equal(Green, Pixel(window, X(window, 125000000), bottom - 35))
            ' An exon of GENEB, the reverse-strand gene, is drawn in orange in the lower
            ' annotation row.
            Assert.Equal(Orange, Pixel(window, X(window, 61000000), bottom - 15))
            Hover(window, X(window, 125000000), bottom - 35)
            Assert.Equal(" Gene- GENEA", window.Text)
            Hover(window, X(window, 70000000), bottom - 15)
            ' Hovering anywhere in a gene's span names it in the title, not just over its exons.
            Assert.Equal(" Gene- GENEB", window.Text)

            ' Zoomed in from about 110 to 140 Mb, the gene follows.
            Drag(window, X(window, 110000000), X(window, 140000000))
            DirectCast(Find(window, "btnZoom"), Button).PerformClick()
            Dim scale As Single = CSng((Plot(window).Width - 50) / Chr1Span)
            Dim start As Integer = CInt((X(window, 110000000) - 20) / scale), finish As Integer = CInt((X(window, 140000000) - 20) / scale)
            ' The zoomed plot maps positions from the interval's start over its own span, and
            ' GENEA is found there.
            Assert.Equal(Green, Pixel(window, X(window, 125000000, finish - start, start), bottom - 35))
            ' The second press zooms back out before the bands are shown.
            DirectCast(Find(window, "btnZoom"), Button).PerformClick()

            Check(window, "rboCytoBands")
            ' Band p13, 30 to 125 Mb.
            Assert.Equal(Green, Pixel(window, X(window, 80000000), bottom - 15))
            Hover(window, X(window, 80000000), bottom - 15)
            Assert.Equal(" Cytogenetic band - 1p13", window.Text)

            Check(window, "rboNone")
            Dim colours As HashSet(Of Integer) = AllPixels(Plot(window).Image)
            ' With no annotation chosen, neither colour is drawn anywhere.
            Assert.DoesNotContain(Green, colours)
            Assert.DoesNotContain(Orange, colours)
        End Using
        Using window As CNVViewerWindow = Viewer(Family())
            ' Without loaded annotation, its options are disabled.
            Assert.False(Find(window, "rboCCDS").Enabled)
            Assert.False(Find(window, "rboCytoBands").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ExportWritesTheSelectedMarkersOfTheTickedFields()
        Using window As CNVViewerWindow = Viewer(Family())
            ' Selects from 40 to 160 Mb, which holds the three markers written below.
            Drag(window, X(window, 40000000), X(window, 160000000))
            Check(window, "chkCNState")
            Dim folder As String = NewFolder()
            ' Cancelling the save dialog writes no file.
            Answering(Sub() Click(window, "btnExport_Click"), New String() {Nothing})
            Assert.Empty(Directory.GetFiles(folder))

            Dim file As String = Path.Combine(folder, "region.txt")
            Answering(Sub() Click(window, "btnExport_Click"), file)
            Dim rows() As String = IO.File.ReadAllLines(file)
            ' The first row names each ticked field above its first column.
            Assert.Equal(vbTab & vbTab & vbTab & "CN state" & vbTab & vbTab & vbTab, rows(0))
            ' The second row gives the file paths, so only their names are compared.
            Assert.Equal({"Probeset", "Chromosome", "Position", "aff1.txt", "aff2.txt", "unaff1.txt", "RS name"}, rows(1).Split(vbTab(0)).Select(Function(name) Path.GetFileName(name)))
            ' The rows are the selected markers in position order. A marker with no RS name gets ~
            ' in that column.
            Assert.Equal({String.Join(vbTab, "SNP_A-0001", "1", "50000000", "1", "1", "0", "RS1001"),
                          String.Join(vbTab, "CN_0002", "1", "100000000", "1", "1", "2", "~"),
                          String.Join(vbTab, "SNP_A-0002", "1", "150000000", "1", "1", "1", "RS1002")}, rows.Skip(2))
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesThePlotWithoutTheSelectionLines()
        Using window As CNVViewerWindow = Viewer(Family())
            ' Draws selection lines on the shown plot before saving.
            Drag(window, 120, 220)
            Dim file As String = Path.Combine(NewFolder(), "plot.bmp")
            Answering(Sub() Click(window, "btmSaveImage_Click"), file)
            Using saved As New Bitmap(file)
                Assert.Equal(Plot(window).Size, saved.Size)
                Assert.Equal(Red, Pixel(window, 120, 30))
                ' The saved image is the plot without the selection line.
                Assert.NotEqual(Red, saved.GetPixel(120, 30).ToArgb())
                ' The saved image still holds the data, such as CN_0002's state 1 at 100 Mb.
                Assert.Equal(Red, saved.GetPixel(X(window, 100000000), Y(window, 0, 1)).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ResizingRedrawsAfterAPauseAndCloseReturns()
        ' No Using block, because Quit disposes the window itself.
        Dim window As CNVViewerWindow = Viewer(Family())
        Dim before As Integer = Plot(window).Width
        window.Width += 100
        Dim waiting As Stopwatch = Stopwatch.StartNew()
        ' The redraw follows the resize only after a pause, so messages are pumped for up to five
        ' seconds.
        Do Until Plot(window).Image.Width <> before OrElse waiting.ElapsedMilliseconds > 5000
            Application.DoEvents()
        Loop
        ' The image is rebuilt at the new width, 100 pixels wider.
        Assert.Equal(before + 100, Plot(window).Image.Width)
        DirectCast(Find(window, "btnQuit"), Button).PerformClick()
        Assert.True(window.IsDisposed)
    End Sub
End Class
