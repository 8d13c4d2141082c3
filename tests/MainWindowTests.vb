''' <summary>
''' The main window's jobs, each run through CNViewerData as the program joins it: its buttons'
''' handlers, answered as a user answers their dialogs.
''' </summary>
Public Class MainWindowTests
    ''' <summary>
    ''' Joined between fields to build tab-separated rows.
    ''' </summary>
    Private Shared ReadOnly Tab As String = vbTab

    <Fact>
    Public Sub TheMainWindowOpensWithItsResources()
        ' A plain Form carries the default icon, so a different one shows that the main window
        ' loaded its own resources.
        Using main As New CNViewerData(), plain As New Form()
            Assert.Equal("CNViewer", main.Text)
            ' Controls.Find searches nested containers, so Label5 is found wherever it sits.
            Assert.Contains("'Analyse'", Find(main, "Label5").Text)
            Assert.NotSame(plain.Icon, main.Icon)
        End Using
    End Sub

    <Fact>
    Public Sub TheAffectedsAreTheFilesOfAFolderOrOneFile()
        Using main As New CNViewerData()
            ' The dialog is answered with the folder. Both of its files become the affecteds, and
            ' with them set, Analyse is enabled.
            Answering(Sub() Click(main, "btnAffecteds_Click"), Path.Combine(Data, "affected"))
            Assert.Equal(2, DirectCast(GetField(main, "Affecteds"), String()).Length)
            Assert.EndsWith("affected", Find(main, "lblAffecteds").Text)
            Assert.True(Find(main, "btnAnalyse").Enabled)

            ' Ticking the box turns the button into a single-file chooser, and its text changes to
            ' match.
            DirectCast(Find(main, "chkAffectedFile"), CheckBox).Checked = True
            Assert.Equal("Affected", Find(main, "btnAffecteds").Text)
            Dim file As String = Path.Combine(Data, "affected", "aff2.txt")
            Answering(Sub() Click(main, "btnAffecteds_Click"), file)
            ' One chosen file is held as a one-element array, just as a folder's files are.
            Assert.Equal({file}, GetField(main, "Affecteds"))
        End Using
    End Sub

    <Fact>
    Public Sub CancellingChangesNothingAndAFolderWithoutFilesUnsetsTheAffecteds()
        Using main As New CNViewerData()
            Answering(Sub() Click(main, "btnAffecteds_Click"), Path.Combine(Data, "affected"))
            ' A Nothing answer presses Cancel, which leaves the earlier two files and the enabled
            ' Analyse as they were.
            Answering(Sub() Click(main, "btnAffecteds_Click"), New String() {Nothing})
            Assert.Equal(2, DirectCast(GetField(main, "Affecteds"), String()).Length)
            Assert.True(Find(main, "btnAnalyse").Enabled)

            ' A folder with no files resets the label and disables Analyse rather than keeping the
            ' old choice.
            Answering(Sub() Click(main, "btnAffecteds_Click"), NewFolder())
            Assert.Equal("Not Set", Find(main, "lblAffecteds").Text)
            Assert.False(Find(main, "btnAnalyse").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TheUnaffectedsEnableAnalyseOnlyWithAffecteds()
        Using main As New CNViewerData()
            ' The unaffecteds alone are not enough for Analyse; it stays disabled until affecteds
            ' are set.
            Answering(Sub() Click(main, "btnUnaffecteds_Click"), Path.Combine(Data, "unaffected"))
            Assert.Single(DirectCast(GetField(main, "Unaffecteds"), String()))
            Assert.EndsWith("unaffected", Find(main, "lblUnaffecteds").Text)
            Assert.False(Find(main, "btnAnalyse").Enabled)

            Answering(Sub() Click(main, "btnAffecteds_Click"), Path.Combine(Data, "affected"))
            DirectCast(Find(main, "chkUnaffectedFile"), CheckBox).Checked = True
            Assert.Equal("Unaffected", Find(main, "btnUnaffecteds").Text)
            Dim file As String = Path.Combine(Data, "unaffected", "unaff1.txt")
            Answering(Sub() Click(main, "btnUnaffecteds_Click"), file)
            Assert.Equal({file}, GetField(main, "Unaffecteds"))
            Assert.True(Find(main, "btnAnalyse").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub GeneAnnotationLoadsMergesAndIndexesThePublicIdenticalRecords()
        Using main As New CNViewerData()
            ' Loads the annotation file as a user would, through the dialog.
            Answering(Sub() Click(main, "btnGene_Click"), Path.Combine(Data, "ccds.txt"))
            Assert.EndsWith("ccds.txt", Find(main, "lblCCDS").Text)
            ' The arrays are indexed by chromosome number, so 1 is chromosome 1 and 23 is X.
            Dim loaded()() As CCDS = DirectCast(GetField(main, "CCDSData"), CCDS()())
            ' The withdrawn and the partly matching records are left out.
            Assert.Equal(4, loaded(1).Length)
            Assert.Equal("GENEX", Assert.Single(loaded(23)).Name)

            ' Only neighbouring records of one gene are merged: their span and exons join.
            Dim merged() As CCDS = DirectCast(GetField(main, "CCDSMinimumSet"), CCDS()())(1)
            ' GENEA appears twice because a GENEB record lies between its records.
            Assert.Equal({"GENEA", "GENEB", "GENEA"}, merged.Select(Function(gene) gene.Name))
            ' The merged record runs from the first record's start to the last record's end.
            Assert.Equal({10000000, 30000000}, {merged(0).StartPlace, merged(0).EndPlace})
            ' The exon locations of both merged records are joined into one list of four.
            Assert.Equal(4, DirectCast(Invoke(merged(0), "CCDSLocations"), Array).Length)
            ' True marks the forward strand: GENEA is forward and GENEB reverse.
            Assert.Equal({True, False, True}, merged.Select(Function(gene) gene.Strand))

            Dim index() As ArrayCCDSPlace = DirectCast(GetField(main, "CCDSIndex"), ArrayCCDSPlace()())(1)
            ' The index lists the same three records in another order, with the two GENEA entries
            ' together.
            Assert.Equal({"GENEA", "GENEA", "GENEB"}, index.Select(Function(place) place.Name))

            ' A file of fewer than five lines: the header and two records.
            Answering(Sub() Click(main, "btnGene_Click"), Written(IO.File.ReadAllLines(Path.Combine(Data, "ccds.txt")).Take(3).ToArray()))
            ' The file is accepted and gives no message even though it is this short.
            Assert.Empty(Messages)
            ' The new file replaces the earlier data: only its two records remain.
            Assert.Equal(2, DirectCast(GetField(main, "CCDSData"), CCDS()())(1).Length)
        End Using
    End Sub

    <Fact>
    Public Sub CytogeneticAnnotationLoadsTheBandsSortedByStart()
        Using main As New CNViewerData()
            Answering(Sub() Click(main, "btnCytogenetic_Click"), Path.Combine(Data, "cytoband.txt"))
            Assert.EndsWith("cytoband.txt", Find(main, "lblCyto").Text)
            Dim bands()() As Cytogenetic = DirectCast(GetField(main, "CytoBands"), Cytogenetic()())
            ' The bands of a chromosome are held sorted by start, whatever their order in the
            ' file.
            Assert.Equal({"p36", "p13", "q21"}, bands(1).Select(Function(band) band.Name))
            Assert.Equal({0, 30000000, 125000000}, bands(1).Select(Function(band) band.StartOfRegion))
            ' Index 23 is chromosome X; its second band ends at 155 Mb.
            Assert.Equal(155000000, bands(23)(1).EndOfRegion)
        End Using
    End Sub

    <Fact>
    Public Sub AnnotationFilesOfAnotherFormatAreRefused()
        ' The header of the gene annotation format, eleven columns.
        Dim header As String = String.Join(Tab, "#chromosome", "nc_accession", "gene", "gene_id", "ccds_id", "ccds_status", "cds_strand", "cds_from", "cds_to", "cds_locations", "match_type")
        ' The full sample file passes the format check.
        Assert.True(New CCDSFields(Path.Combine(Data, "ccds.txt")).All_Fields)
        ' Replacing one column name with a duplicate of another fails the check.
        Assert.False(New CCDSFields(Written(header.Replace("nc_accession", "gene"), "", "", "", "")).All_Fields)
        ' Dropping match_type leaves the header one column short.
        Dim nine As String = Written(header.Replace(Tab & "match_type", ""), "", "", "", "")
        Assert.False(New CCDSFields(nine).All_Fields)

        Using main As New CNViewerData()
            Answering(Sub() Click(main, "btnGene_Click"), nine)
            ' A refused file shows this message, puts the label back to Not set and leaves
            ' CCDSIDFields null.
            Assert.Equal({"The file does not have the correct format."}, Messages)
            Assert.Equal("Not set", Find(main, "lblCCDS").Text)
            Assert.Null(GetField(main, "CCDSIDFields"))

            Answering(Sub() Click(main, "btnCytogenetic_Click"), Path.Combine(Data, "cytoband.txt"))
            ' A row whose chromosome cannot be read makes the whole file fail.
            Answering(Sub() Click(main, "btnCytogenetic_Click"), Written("chrZ" & Tab & "0" & Tab & "100" & Tab & "p1" & Tab & "gneg"))
            Assert.Equal({"An error occured reading the file"}, Messages)
            Assert.Equal("Not set", Find(main, "lblCyto").Text)
            ' A failed load also clears the bands loaded before it, not just the new ones.
            Assert.Null(DirectCast(GetField(main, "CytoBands"), Cytogenetic()())(1))
        End Using
    End Sub

    ''' <summary>A copy of one of the data folders, free to change.</summary>
    Private Shared Function Copied(ByVal folder As String) As String
        ' Copies the files so that SetState can change them without touching data/.
        Dim copy As String = NewFolder()
        For Each file As String In Directory.GetFiles(Path.Combine(Data, folder))
            IO.File.Copy(file, Path.Combine(copy, Path.GetFileName(file)))
        Next
        Return copy
    End Function

    ''' <summary>Sets CN_0002's copy-number state in every file of a folder.</summary>
    Private Shared Sub SetState(ByVal folder As String, ByVal state As Integer)
        For Each file As String In Directory.GetFiles(folder)
            Dim lines() As String = IO.File.ReadAllLines(file)
            ' The row is found by its probe set, the first field.
            Dim row As Integer = Array.FindIndex(lines, Function(line) line.StartsWith("CN_0002"))
            Dim fields() As String = lines(row).Split(vbTab(0))
            ' Field 3 is the CN state column of the sample files.
            fields(3) = state.ToString()
            lines(row) = String.Join(Tab, fields)
            IO.File.WriteAllLines(file, lines)
        Next
    End Sub

    <Fact>
    Public Sub AnalyseReadsEveryIndividualAndReloadsOnlyAChangedGroup()
        ' Copies are used because SetState rewrites the files later in this test.
        Dim affected As String = Copied("affected"), unaffected As String = Copied("unaffected")
        ' A row on chromosome MT, which the program does not show, after CN_0003 in aff1.txt.
        Dim first As String = Path.Combine(affected, "aff1.txt")
        ' The inserted MT row must not appear among chromosome 1's markers or displace the rows
        ' around it.
        IO.File.WriteAllLines(first, IO.File.ReadAllLines(first).SelectMany(Function(line) If(line.StartsWith("CN_0003"), {line, String.Join(Tab, "CN_0301", "MT", "3000", "2")}, {line})))
        Using main As New CNViewerData()
            Answering(Sub() Click(main, "btnAffecteds_Click"), affected)
            Answering(Sub() Click(main, "btnUnaffecteds_Click"), unaffected)
            Answering(Sub() Click(main, "btnAnalyse_Click"))
            Dim shown As CNVViewerWindow = Assert.Single(Viewers)
            ' One flag for each individual, affecteds first; the lone unaffected is False.
            Assert.Equal({True, True, False}, GetField(shown, "Status"))
            Dim chr1() As CNV = Markers(shown, 1)
            Assert.Equal({"CN_0001", "SNP_A-0001", "CN_0002", "SNP_A-0002", "CN_0003"}, chr1.Select(Function(marker) marker.ProbeSet))
            Assert.Equal({False, True, False, True, False}, chr1.Select(Function(marker) marker.IsASNP))
            ' CN_0003 is state 2 in aff1.txt, 3 in aff2.txt and 3 in the unaffected file.
            Dim affecteds() As String = DirectCast(GetField(main, "Affecteds"), String())
            ' CNStates holds the affecteds in the order of the Affecteds array, then the
            ' unaffected.
            Assert.Equal(affecteds.Select(Function(file) If(file.EndsWith("aff1.txt"), 2, 3)).Concat({3}), chr1(4).CNStates)
            ' The last row of the first affected file is a marker too.
            Assert.Equal({4, 4, 2}, Markers(shown, 23).Last().CNStates)

            ' The same marker object is kept, so the later asserts show values updated in place.
            Dim cn0002 As CNV = chr1(2)
            SetState(unaffected, 4)
            Answering(Sub() Click(main, "btnAnalyse_Click"))
            ' Changing the files without choosing them again has no effect: Analyse reuses what
            ' was already loaded.
            Assert.Equal({1, 1, 2}, cn0002.CNStates)
            Answering(Sub() Click(main, "btnUnaffecteds_Click"), unaffected)
            Answering(Sub() Click(main, "btnAnalyse_Click"))
            ' Choosing the unaffected folder again makes Analyse reread that group, so its new
            ' state 4 appears.
            Assert.Equal({1, 1, 4}, cn0002.CNStates)
            SetState(affected, 3)
            Answering(Sub() Click(main, "btnAffecteds_Click"), affected)
            Answering(Sub() Click(main, "btnAnalyse_Click"))
            ' Reloading the affecteds picks up their new state of 3 and keeps the unaffected's 4.
            Assert.Equal({3, 3, 4}, cn0002.CNStates)
            ' Both affecteds now share state 3 and the unaffected has 4, so the mask is 3.
            Assert.Equal(3, cn0002.CNStateMask)
        End Using
    End Sub

    <Fact>
    Public Sub AnalyseNeedsTheIdentityColumnsInTheFirstAffectedFile()
        Using main As New CNViewerData()
            DirectCast(Find(main, "chkAffectedFile"), CheckBox).Checked = True
            ' A file with no Chromosome column.
            Answering(Sub() Click(main, "btnAffecteds_Click"), Written("ProbeSet" & Tab & "Position" & Tab & "CNState", "CN_1" & Tab & "100" & Tab & "2"))
            Answering(Sub() Click(main, "btnAnalyse_Click"))
            ' Analyse stops with this message and opens no viewer.
            Assert.Equal({"Could not identify the chromosome, position and ID columns"}, Messages)
            Assert.Empty(Viewers)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingRemembersTheFoldersThatTheNextStartOffers()
        Dim gone As String = NewFolder()
        Using closing As New CNViewerData()
            ' The fields are set directly, as if both folders had been chosen.
            SetField(closing, "Affected", Path.Combine(Data, "affected"))
            SetField(closing, "Unaffected", gone)
            ' The close handler stores the folders for the next start.
            Invoke(closing, "CNViewerData_FormClosed", Nothing, Nothing)
        End Using
        ' The unaffected folder is deleted before the next start.
        Directory.Delete(gone)
        Using starting As New CNViewerData()
            Answering(Sub() Invoke(starting, "CNViewerData_Load", Nothing, EventArgs.Empty))
            Assert.Equal(Path.Combine(Data, "affected"), GetField(starting, "Affected"))
            ' A remembered folder that no longer exists is not offered again, so only the affected
            ' folder comes back.
            Assert.Null(GetField(starting, "Unaffected"))
        End Using
    End Sub

    <Fact>
    Public Sub QuitClosesTheProgram()
        ' No Using block, because Quit disposes the window itself.
        Dim main As New CNViewerData()
        Click(main, "btnQuit_Click")
        Assert.True(main.IsDisposed)
    End Sub
End Class
