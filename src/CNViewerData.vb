''' <summary>
''' Loads tab-separated copy-number marker files for affected and optional unaffected people, plus
''' optional gene (CCDS) and cytogenetic band files, into per-chromosome jagged arrays where slot 23
''' is X, 24 is Y and 25 is m. Analysis runs GetFields on the first affected file, then SetCNVArray
''' to build and sort the marker arrays from that same file. ReadFile then merges every further file
''' into the existing markers by binary search on probeset ID, and a sort by place and SetMasks
''' follow. Every file must share the first file's column layout. The form's fields hold this state
''' and are handed to CNVViewerWindow.
''' </summary>
Public Class CNViewerData

    'The main marker array
    Dim CNVs As Marker()() = New Marker(24)() {} 'An arry of chromosomes
    ''' <summary>
    ''' One flag per person in load order: affecteds fill the first slots as True and unaffecteds
    ''' follow with the False that ReDim leaves, so slot n matches the Count passed to ReadFile for
    ''' that person's file.
    ''' </summary>
    Dim Status() As Boolean
    ''' <summary>
    ''' Full paths of the unaffected files in the current selection, either every .txt file of a
    ''' chosen folder or one chosen file; Nothing before the first selection and a zero-length array
    ''' after an empty folder.
    ''' </summary>
    Dim Unaffecteds() As String
    ''' <summary>
    ''' Full paths of the affected files; Affecteds(0) supplies the column layout and, in a full
    ''' analysis, the marker list itself.
    ''' </summary>
    Dim Affecteds() As String
    ''' <summary>
    ''' Last chosen unaffected folder or file path; saved on close and used as a start folder for
    ''' the folder dialogs.
    ''' </summary>
    Dim Unaffected As String
    ''' <summary>
    ''' Last chosen affected folder or file path; btnUnaffecteds_Click enables analysis only when
    ''' this is non-empty.
    ''' </summary>
    Dim Affected As String
    ''' <summary>
    ''' True once an analysis succeeded for the current selection; every new selection clears it,
    ''' and while it stays True btnAnalyse_Click opens the viewer without reloading.
    ''' </summary>
    Dim WasAnalysed As Boolean
    ''' <summary>
    ''' Set by a new affected selection and cleared after each analysis attempt; with NewUnaffecteds
    ''' it decides which group btnAnalyse_Click reloads.
    ''' </summary>
    Dim NewAffecteds As Boolean
    Dim NewUnaffecteds As Boolean
    ''' <summary>
    ''' Column positions found by GetFields in the first affected file and applied to every file
    ''' read afterwards.
    ''' </summary>
    Dim Indexes As Structures.Fields
    'The gene annotation data.
    Dim CCDSIDFields As CCDSFields
    ''' <summary>
    ''' Gene rows kept by GetCCDSData, one array per chromosome in CCDSSort order; the 26 slots run
    ''' 0 to 25 and only 1 to 25 are filled.
    ''' </summary>
    Dim CCDSData As CCDS()() = New CCDS(25)() {}
    ''' <summary>
    ''' Per chromosome, (slot, name) pairs pointing into CCDSMinimumSet, sorted with CCDSIndexSort
    ''' so a gene can be found by name.
    ''' </summary>
    Dim CCDSIndex(25)() As ArrayCCDSPlace
    ''' <summary>
    ''' Per chromosome, CCDSData with each run of adjacent same-named entries folded into one entry.
    ''' </summary>
    Dim CCDSMinimumSet(25)() As CCDS
    'Get the banding information
    Dim CytoBands(25)() As Cytogenetic
    'Remember the location at close down, reopen from last time
    Private Sub CNViewerData_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Stores the current paths so the next load can restore them; an empty string is stored
        ' after a folder that held no .txt files.
        My.Settings("AffectedString") = Affected
        My.Settings("UnAffectedString") = Unaffected
    End Sub
    'Check to see if the last used locations are still available and note of the location of the programme files
    Private Sub CNViewerData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Works out the security zone of the program's folder; only the zones listed below raise a
        ' warning, and any other zone passes silently.
        Dim ThisZone As System.Security.Policy.Zone = System.Security.Policy.Zone.CreateFromUrl(My.Application.Info.DirectoryPath)
        ' Both sides are upper-cased, so the match does not depend on the case of the enum name.
        Select Case ThisZone.SecurityZone.ToString.ToUpper
            Case "Internet".ToUpper, "Intranet".ToUpper
                MsgBox("The programme is running from the " & ThisZone.SecurityZone.ToString & "." & vbNewLine & _
                       "Depending on your computer settings the programme may not be able to open and/or save files." & vbNewLine & _
                       "If the programme does not respond when you try to open or save a file move the programme file " & _
                       "to your desktop and retry.", MsgBoxStyle.Information, "Untrusted site")
            Case "NoZone".ToUpper
                MsgBox("The programme can't workout where it is running from." & vbNewLine & _
                       "Depending on your computer settings the programme may not be able to open and/or save files." & vbNewLine & _
                       "If the programme does not respond when you try to open or save a file move the programme file " & _
                       "to your desktop and retry.", MsgBoxStyle.Information, "Untrusted site")
            Case "Untrusted".ToUpper
                MsgBox("The programme is running from an Untrusted zone." & vbNewLine & _
                       "Depending on your computer settings the programme may not be able to open and/or save files." & vbNewLine & _
                       "If the programme does not respond when you try to open or save a file move the programme file " & _
                       "to your desktop and retry.", MsgBoxStyle.Information, "Untrusted site")
        End Select
        ' A missing setting, or a Nothing value reaching ToString, throws here and is ignored,
        ' leaving the field unset.
        Try
            Dim temp As String = My.Settings("AffectedString").ToString
            ' Only an existing directory is restored; a saved single-file path fails
            ' Directory.Exists and is not brought back.
            If System.IO.Directory.Exists(temp) Then
                Affected = temp
            End If
        Catch ex As Exception

        End Try
        Try
            Dim temp As String = My.Settings("UnAffectedString").ToString
            If System.IO.Directory.Exists(temp) Then
                Unaffected = temp
            End If
        Catch ex As Exception

        End Try
    End Sub
    'Find the fields in the current file.
    Private Function GetFields(ByVal ThisFile As String) As Structures.Fields
        ' Reads ThisFile only as far as the first line not starting with #, treats it as the
        ' tab-separated header and records the column number of each known name, compared in lower
        ' case. Success needs probeset, chromosome and position; cnstate, log2ratio, smoothsignal
        ' and the SNP columns are optional.
        Dim sr As IO.StreamReader
        Dim FieldRCount As Integer
        Dim SNPFound As Boolean
        ' Initialises the function's return variable through SetValues before any column is
        ' recorded; every early return hands back this same structure.
        GetFields.SetValues()
        Try
            sr = New IO.StreamReader(ThisFile)
            Dim line As String = ""
            'Look for the first line with info and not a header line.
            While sr.Peek > 0
                line = sr.ReadLine()
                If line(0) <> "#" Then Exit While
                ' Cleared after each # line, so a file holding only # lines ends the loop with
                ' line as Nothing rather than the last comment.
                line = Nothing
            End While
            If sr.Peek = 0 Then
                MsgBox("Could not rfind the column id fields in file : " & ThisFile.Substring(ThisFile.LastIndexOf("\") + 1), MsgBoxStyle.Information, "Error")
                GetFields.success = False
                Return GetFields
            End If
            'Get the fields
            Dim fields() As String = line.Split(vbTab)
            ' Every header column is tested; if a name appears twice the later column number wins,
            ' but its weight is added twice.
            For i As Integer = 0 To fields.GetUpperBound(0)
                Select Case fields(i).ToLower
                    Case "probeset"
                        GetFields.probeset = i
                        ' The three required columns add the distinct weights 1, 2 and 4, so
                        ' FieldRCount reaches 7 only when each is seen exactly once; probeset,
                        ' chromosome and position give 1+2+4 = 7, while a repeated chromosome
                        ' column with no position gives 1+2+2 = 5 and fails.
                        FieldRCount = FieldRCount + 1
                    Case "chromosome"
                        GetFields.chromosome = i
                        FieldRCount = FieldRCount + 2
                    Case "chromosomal position", "position"
                        GetFields.ChromosomePosition = i
                        FieldRCount = FieldRCount + 4
                    Case "cnstate"
                        GetFields.CNstate = i
                    Case "log2ratio"
                        GetFields.Log2Ratio = i
                    Case "smoothsignal"
                        GetFields.SmoothSignal = i
                    Case "loh"
                        GetFields.LOH = i
                        SNPFound = True
                    Case "allele difference"
                        GetFields.AlleleDifference = i
                        SNPFound = True
                    Case "dbsnp rs id"
                        GetFields.RSName = i
                        SNPFound = True
                End Select
            Next
            ' HasSNPs is True when any of the loh, allele difference or dbsnp rs id columns is
            ' present.
            GetFields.HasSNPs = SNPFound
            'If the 7 main fields are not present then fail
            If FieldRCount <> 7 Then
                ' Leaves without setting success to True when a required column is missing or
                ' repeated.
                Return GetFields
            End If
            GetFields.success = True
        Catch ioe As IO.IOException
            ' IOException is caught first so a locked file gets the more specific message; any
            ' other error gets the plain one.
            MsgBox("Could not read data in file: " & ThisFile.Substring(ThisFile.LastIndexOf("\") + 1) & _
                   vbNewLine & "Is it open in another program?", MsgBoxStyle.Information, "Error")
            GetFields.success = False
        Catch ex As Exception
            MsgBox("Could not read data in file: " & ThisFile.Substring(ThisFile.LastIndexOf("\") + 1), MsgBoxStyle.Information, "Error")
            GetFields.success = False
        Finally
            ' Finally also runs on the early returns inside the Try, so the reader is closed on
            ' those paths too.
            If Not (sr Is Nothing) Then sr.Close()
        End Try
        Return GetFields
    End Function
    ''' <summary>
    ''' Builds the marker arrays from ThisFile in two passes: the first counts data rows per
    ''' chromosome bucket so each CNVs(i) can be sized exactly, the second creates a CNV or SNP
    ''' marker per row. Count is handed to every marker constructor. Returns 1 on success, or -1
    ''' after showing a message on any error.
    ''' </summary>
    Private Function SetCNVArray(ByVal ThisFile As String, ByVal Indexes As Structures.Fields, ByVal Count As Integer) As Integer
        Dim sr As IO.StreamReader
        Dim location As Integer 'what are we going to call that chromosome
        Try
            ' Row counts for buckets 0 to 24: numbered chromosomes go to their own number, X to 23
            ' and Y to 24.
            Dim temp(24) As Integer
            Dim chrIndex As Integer = Indexes.chromosome 'chromosome index
            Dim probsetIndex As Integer = Indexes.probeset ' probeset number index
            sr = New IO.StreamReader(ThisFile)
            Dim line As String = ""
            While sr.Peek > 0
                line = sr.ReadLine()
                If line(0) <> "#"c Then Exit While
            End While
            ' The header-skip loop stops on the header line itself, so this read fetches the first
            ' data row.
            line = sr.ReadLine()
            'count the lines per marker
            Dim fields() As String
            While line IsNot Nothing
                fields = line.Split(vbTab)
                ' Rows too short to reach the chromosome column are not counted.
                If fields.GetUpperBound(0) >= chrIndex Then
                    Select Case fields(chrIndex)
                        Case "Y"
                            temp(24) += 1
                        Case "X"
                            temp(23) += 1
                        Case Else
                            ' Names other than X and Y are counted only when they start with a
                            ' digit; CInt then turns a name such as 7 into bucket 7.
                            If Char.IsDigit(fields(chrIndex)(0)) Then  'if it starts with a character or number
                                temp(CInt(fields(chrIndex))) += 1
                            End If
                    End Select
                End If
                line = Nothing
                line = sr.ReadLine()
            End While
            For i As Integer = 0 To temp.GetUpperBound(0)
                ' A bucket with no rows is ReDimmed to upper bound -1, an empty array rather than
                ' Nothing, which the Length check before sorting relies on.
                ReDim CNVs(i)(temp(i) - 1)
            Next
            ' Counters restart at zero for the fill pass, which sees the same rows in the same
            ' order as the count pass, so each row lands in a slot sized for it.
            temp = New Integer(24) {}
            sr.Close()
            Me.Text = "Creating database"
            ' DoEvents lets the title-bar progress text repaint during the long read.
            Application.DoEvents()
            'Make the arrays of markers, CNV and SNP
            sr = New IO.StreamReader(ThisFile)
            While sr.Peek > 0
                line = sr.ReadLine()
                If line(0) <> "#"c Then Exit While
            End While
            line = sr.ReadLine()
            While line IsNot Nothing
                fields = line.Split(vbTab)
                location = -1
                If fields.GetUpperBound(0) >= chrIndex Then
                    Select Case fields(chrIndex)
                        Case "Y"
                            temp(24) += 1
                            location = 24
                        Case "X"
                            temp(23) += 1
                            location = 23
                        Case Else
                            If Char.IsDigit(fields(chrIndex)(0)) Then  'if it starts with a character or number
                                location = CInt(fields(chrIndex))
                                ' temp(location) has just been incremented, so the k-th row of a
                                ' chromosome fills slot k-1; the third chromosome 5 row goes to
                                ' CNVs(5)(2).
                                temp(location) += 1
                            End If
                    End Select
                End If
                If location = -1 Then
                    ' A row of no chromosome, X, Y or number: the count pass left it out too.
                ElseIf fields(probsetIndex).StartsWith("CN") Then
                    CNVs(location)(temp(location) - 1) = New CNV(fields, Indexes, Count)
                ElseIf fields(probsetIndex).StartsWith("SN") Then 'if it's a SNP
                    ' SN-prefixed probesets become SNP markers, which later code tells apart
                    ' through IsASNP.
                    CNVs(location)(temp(location) - 1) = New SNP(fields, Indexes, Count)
                End If
                line = Nothing
                line = sr.ReadLine()
            End While
            'The CNVs need sorting alphabetically to easy the searching later
            Dim CurrentSortFirst As New CNVSort
            For i As Integer = 0 To CNVs.GetUpperBound(0)
                If CNVs(i).Length <> 0 Then
                    ' ReadFile finds markers with Array.BinarySearch and CNVBinarySearch, which
                    ' only works when each array is already ordered the way that comparer expects,
                    ' so this sort precedes any ReadFile call.
                    Array.Sort(CNVs(i), CurrentSortFirst)
                End If
            Next
        Catch ioe As IO.IOException
            MsgBox("Could not read data in file: " & ThisFile.Substring(ThisFile.LastIndexOf("\") + 1) & _
                   vbNewLine & "Is it open in another program?", MsgBoxStyle.Information, "Error")
            Return -1
        Catch ex As Exception
            MsgBox("Could not read data in file: " & ThisFile.Substring(ThisFile.LastIndexOf("\") + 1), MsgBoxStyle.Information, "Error")
            Return -1
        Finally
            If Not (sr Is Nothing) Then sr.Close()
        End Try
        ' Reached only when neither Catch has returned.
        Return 1
    End Function
    ''' <summary>
    ''' Merges one further person's file into the markers already built: each data row goes to its
    ''' chromosome bucket, its probeset ID is binary-searched there, and a found marker takes the
    ''' row's values for person slot Count. Rows whose ID is not found, including IDs absent from
    ''' the first affected file, are skipped. Returns 1, or -1 after a message on error.
    ''' </summary>
    Private Function ReadFile(ByVal ThisFile As String, ByVal Count As Integer, ByVal Affected As Boolean, ByVal indexes As Structures.Fields) As Integer
        Dim sr As IO.StreamReader
        Dim location As Integer ' what are we going to call that chromosome
        Try
            Dim chrIndex As Integer = indexes.chromosome
            Dim CNVFinderClass As New CNVBinarySearch
            Dim probsetIndex As Integer = indexes.probeset ' probeset number index
            Dim index As Integer
            sr = New IO.StreamReader(ThisFile)
            Dim line As String = ""
            ' Stops at the header line, so the loop below starts with the first data row.
            While sr.Peek > 0
                line = sr.ReadLine()
                If line(0) <> "#"c Then Exit While
            End While
            While sr.Peek > 0
                line = Nothing
                line = sr.ReadLine()
                Dim fields() As String = line.Split(vbTab)
                If fields.GetUpperBound(0) >= chrIndex Then
                    Select Case fields(chrIndex)
                        Case "Y"
                            location = 24
                            ' BinarySearch returns a negative number when the ID is absent, so
                            ' index > -1 means a match.
                            index = Array.BinarySearch(CNVs(location), fields(probsetIndex), CNVFinderClass)
                            If index > -1 Then
                                If CNVs(location)(index).IsASNP = False Then
                                    CNVs(location)(index).SetValues(fields, indexes, Count)
                                Else
                                    ' DirectCast makes the call bind to the SNP type's own
                                    ' SetValues instead of the member reached through the Marker
                                    ' reference.
                                    DirectCast(CNVs(location)(index), SNP).SetValues(fields, indexes, Count)
                                End If
                            End If
                        Case "X"
                            location = 23
                            index = Array.BinarySearch(CNVs(location), fields(probsetIndex), CNVFinderClass)
                            If index > -1 Then
                                If CNVs(location)(index).IsASNP = False Then
                                    CNVs(location)(index).SetValues(fields, indexes, Count)
                                Else
                                    DirectCast(CNVs(location)(index), SNP).SetValues(fields, indexes, Count)
                                End If
                            End If
                        Case Else
                            ' Only digit-leading names are looked up; CInt gives the bucket, and a
                            ' number outside 0 to 24 throws and ends in the Catch with -1.
                            If Char.IsDigit(fields(chrIndex)(0)) Then  'if it starts with a character or number
                                location = CInt(fields(chrIndex))
                                index = Array.BinarySearch(CNVs(location), fields(probsetIndex), CNVFinderClass)
                                If index > -1 Then
                                    If CNVs(location)(index).IsASNP = False Then
                                        CNVs(location)(index).SetValues(fields, indexes, Count)
                                    Else
                                        DirectCast(CNVs(location)(index), SNP).SetValues(fields, indexes, Count)
                                    End If
                                End If
                            End If
                    End Select
                End If
            End While
        Catch ioe As IO.IOException
            MsgBox("Could not read data in file: " & ThisFile.Substring(ThisFile.LastIndexOf("\") + 1) & _
                   vbNewLine & "Is it open in another program?", MsgBoxStyle.Information, "Error")
            Return -1
        Catch ex As Exception
            MsgBox("Could not read data in file: " & ThisFile.Substring(ThisFile.LastIndexOf("\") + 1), MsgBoxStyle.Information, "Error")
            Return -1
        Finally
            If Not (sr Is Nothing) Then sr.Close()
        End Try
        Return 1
    End Function
    'Deal with a filename passed or selected by the user
    Private Sub btnAffecteds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAffecteds.Click
        ' Unchecked means folder mode, taking every .txt file in a chosen folder; checked means a
        ' single affected file.
        If Not chkAffectedFile.Checked Then
            Dim location As String
            Dim startdirectory As String = ""
            ' The dialog opens at the last affected path, else the last unaffected one, else with
            ' no start folder.
            If Not String.IsNullOrEmpty(Affected) Then
                startdirectory = Affected
            ElseIf Not String.IsNullOrEmpty(Unaffected) Then
                startdirectory = Unaffected
            End If
            location = FileAccessClass.FileString(FileAccessClass.FileJob.Directory, "Select the folder of Affected files", startdirectory)
            ' FileString signals a cancelled dialog with either Cancel or an empty string; both
            ' leave the current selection untouched.
            If location = "Cancel" Then
                Exit Sub
            ElseIf location = "" Then 'wierd version of cancel
                Exit Sub
            End If
            ' A new selection invalidates the previous analysis, and NewAffecteds lets
            ' btnAnalyse_Click reload only this group when the unaffecteds are unchanged.
            WasAnalysed = False
            NewAffecteds = True
            Affecteds = System.IO.Directory.GetFiles(location, "*.txt")
            ' A folder with no .txt files clears the affected path and disables analysis, since
            ' every analysis path reads Affecteds(0).
            If Affecteds.Length = 0 Then
                lblAffecteds.Text = "Not Set"
                Affected = ""
                btnAnalyse.Enabled = False
            Else
                lblAffecteds.Text = location.Substring(location.LastIndexOf("\") + 1)
                Affected = location
                btnAnalyse.Enabled = True
            End If
        Else
            Dim location As String = FileAccessClass.FileString(FileAccessClass.FileJob.Open, "Select the file for the affected patient", "Patient data file (*.txt)|*.txt")
            'cancel?
            If location = "Cancel" Then
                Exit Sub
            ElseIf location = "" Then 'wierd version of cancel
                Exit Sub
            End If
            WasAnalysed = False
            ' ReDim gives a one-slot array so single-file mode feeds the same loops as folder
            ' mode.
            ReDim Affecteds(0)
            Affecteds(0) = location
            Affected = location
            WasAnalysed = False
            NewAffecteds = True
            lblAffecteds.Text = location.Substring(location.LastIndexOf("\") + 1)
            Affected = location
            ' Analysis needs only affected data, so a chosen file enables it at once.
            btnAnalyse.Enabled = True
        End If
    End Sub
    Private Sub chkAffectedFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAffectedFile.CheckedChanged
        ' Caption is singular in single-file mode and plural in folder mode.
        If chkAffectedFile.Checked Then
            btnAffecteds.Text = "Affected"
        Else
            btnAffecteds.Text = "Affecteds"
        End If
    End Sub
    'Deal with a filename passed or selected by the user
    Private Sub btnUnaffecteds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnaffecteds.Click
        ' Mirrors btnAffecteds_Click for the unaffected group, except that the Analyse button
        ' depends only on whether an affected path is set, since unaffected data is optional.
        If Not chkUnaffectedFile.Checked Then
            Dim location As String
            Dim startdirectory As String = ""
            If Not String.IsNullOrEmpty(Unaffected) Then
                startdirectory = Unaffected
            ElseIf Not String.IsNullOrEmpty(Affected) Then
                startdirectory = Affected
            End If
            location = FileAccessClass.FileString(FileAccessClass.FileJob.Directory, "Select the folder of UNaffected files", startdirectory)
            If location = "Cancel" Then
                Exit Sub
            ElseIf location = "" Then 'wierd version of cancel
                Exit Sub
            End If
            WasAnalysed = False
            NewUnaffecteds = True
            ' An empty folder still replaces Unaffecteds with a zero-length array, which
            ' btnAnalyse_Click treats as no unaffected group.
            Unaffecteds = System.IO.Directory.GetFiles(location, "*.txt")
            If Unaffecteds.Length = 0 Then
                lblUnaffecteds.Text = "Not Set"
                Unaffected = ""
                If Not String.IsNullOrEmpty(Affected) Then
                    btnAnalyse.Enabled = True
                Else
                    btnAnalyse.Enabled = False
                End If
            Else
                lblUnaffecteds.Text = location.Substring(location.LastIndexOf("\") + 1)
                Unaffected = location
                If Not String.IsNullOrEmpty(Affected) Then
                    btnAnalyse.Enabled = True
                Else
                    btnAnalyse.Enabled = False
                End If
            End If
        Else
            Dim location As String = FileAccessClass.FileString(FileAccessClass.FileJob.Open, "Select the file for the unaffected individual", "Unaffected's data file (*.txt)|*.txt")
            'cancel?
            If location = "Cancel" Then
                Exit Sub
            ElseIf location = "" Then 'wierd version of cancel
                Exit Sub
            End If
            WasAnalysed = False
            ' One-slot array, as in single-file affected mode.
            ReDim Unaffecteds(0)
            Unaffecteds(0) = location
            Unaffected = location
            WasAnalysed = False
            NewUnaffecteds = True
            lblUnaffecteds.Text = location.Substring(location.LastIndexOf("\") + 1)
            Unaffected = location
            If Not String.IsNullOrEmpty(Affected) Then
                btnAnalyse.Enabled = True
            Else
                btnAnalyse.Enabled = False
            End If
        End If
    End Sub
    Private Sub chkUnaffectedFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUnaffectedFile.CheckedChanged
        ' Caption follows the single-file or folder mode, as for the affected button.
        If chkUnaffectedFile.Checked Then
            btnUnaffecteds.Text = "Unaffected"
        Else
            btnUnaffecteds.Text = "Unaffecteds"
        End If
    End Sub
    ''' <summary>
    ''' Chooses how much to reload: with no unaffected group, or when both groups changed, the full
    ''' Analyse; when only one group changed, only that group's files are re-read into the existing
    ''' markers. If WasAnalysed is already True nothing is reloaded and the viewer opens on the
    ''' current data.
    ''' </summary>
    Private Sub btnAnalyse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnalyse.Click
        If WasAnalysed = False Then
            If Unaffecteds Is Nothing OrElse Unaffecteds.Length = 0 Then
                WasAnalysed = Analyse()
            Else
                ' With unaffecteds present and neither flag set, none of the three runs and
                ' WasAnalysed keeps its False value.
                If NewAffecteds And NewUnaffecteds Then
                    WasAnalysed = Analyse()
                ElseIf NewAffecteds Then
                    WasAnalysed = AnalyseNewAffecteds()
                ElseIf NewUnaffecteds Then
                    WasAnalysed = AnalyseNewUnaffecteds()
                End If
            End If
            ' Both flags are cleared after any attempt, whether it succeeded or not.
            NewAffecteds = False
            NewUnaffecteds = False
        End If
        If WasAnalysed Then
            Try
                ' Passes the form's arrays as loaded; the gene and band arrays still hold Nothing
                ' slots when no such file was loaded.
                Dim CNVFinder As New CNVViewerWindow(CNVs, _
                                                     Status, _
                                                     Affecteds, _
                                                     Unaffecteds, _
                                                     Indexes, _
                                                     CCDSData, _
                                                     CCDSMinimumSet, _
                                                     CCDSIndex, _
                                                     CytoBands)
                ' A viewer that found no data to show has closed itself already.
                If Not CNVFinder.IsDisposed Then CNVFinder.ShowDialog()
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reloads only the affected files into markers built by an earlier analysis. Every marker's
    ''' per-person arrays are reset through ResetArrays with True, the markers are re-sorted by
    ''' probeset for ReadFile's search, and each affected file fills slots from 0 upward. The arrays
    ''' are then sorted by place again and masked. Returns False on any failure; Finally re-enables
    ''' the form and restores its title.
    ''' </summary>
    Private Function AnalyseNewAffecteds() As Boolean
        Try
            ' Disabling the form blocks clicks that DoEvents would otherwise let through during
            ' the load.
            Me.Enabled = False
            'start the analysis
            'removing the old data first
            Dim TotMembers As Integer  'Total number of featured people
            Dim NumAffecteds As Integer 'Number of indivuduals
            Dim NumUnAffecteds As Integer 'Number of Unaffected people
            ' Unaffecteds.Length is read before any Nothing check; btnAnalyse_Click only calls
            ' this method when Unaffecteds is non-empty.
            NumUnAffecteds = Unaffecteds.Length
            NumAffecteds = Affecteds.Length
            'Resetting the arrays and setting the composite status
            Me.Text = "Removing old data"
            Application.DoEvents()
            'Delete all the old results data for all members from the ResultsArray
            For j As Integer = 0 To CNVs.GetUpperBound(0)
                If CNVs(j) IsNot Nothing Then
                    For i As Integer = 0 To CNVs(j).GetUpperBound(0)
                        If CNVs(j)(i).IsASNP Then
                            ' DirectCast picks the SNP or CNV ResetArrays; True is passed here for
                            ' an affected reload and False in AnalyseNewUnaffecteds.
                            DirectCast(CNVs(j)(i), SNP).ResetArrays(NumAffecteds, NumUnAffecteds, True)
                        Else
                            DirectCast(CNVs(j)(i), CNV).ResetArrays(NumAffecteds, NumUnAffecteds, True)
                        End If
                    Next
                End If
            Next
            If Unaffecteds Is Nothing Then
                TotMembers = Affecteds.Length
            Else
                TotMembers = Affecteds.Length + Unaffecteds.Length
            End If
            ' Status is rebuilt for the current group sizes; 3 affecteds and 2 unaffecteds give
            ' slots 0 to 4, with 0 to 2 True and 3 and 4 False.
            ReDim Status(TotMembers - 1)
            For i As Integer = 0 To Affecteds.GetUpperBound(0)
                Status(i) = True
            Next
            ' Column positions are taken again from the new first affected file and then used for
            ' every file, as in Analyse.
            Indexes = GetFields(Affecteds(0))
            If Not Indexes.success Then
                MsgBox("Could not identify the chromosome, position and ID columns", MsgBoxStyle.Information, "Error")
                Return False
            End If
            'Sort the data by name to make the binary search easer
            Dim SortByProbset As New SortByProbset
            ' Buckets 1 to 24 are re-sorted because the earlier analysis left them in place order,
            ' not the probeset order that ReadFile's binary search works on.
            For chr As Integer = 1 To 24
                If CNVs(chr) IsNot Nothing Then
                    Array.Sort(CNVs(chr), SortByProbset)
                End If
            Next
            ' Affected files fill person slots from 0, matching the True entries of Status.
            Dim counter As Integer = 0
            For j As Integer = 0 To Affecteds.GetUpperBound(0)
                Select Case j
                    Case 0
                        Me.Text = "Importing 1st affected file"
                        Application.DoEvents()
                    Case 1
                        Me.Text = "Importing 2nd affected file"
                        Application.DoEvents()
                    Case 2
                        Me.Text = "Importing 3rd affected file"
                        Application.DoEvents()
                    Case Else
                        Me.Text = "Importing " & (j + 1).ToString & "th affected file"
                        Application.DoEvents()
                End Select
                ' An unreadable file aborts the reload after ReadFile's own message and this one.
                If ReadFile(Affecteds(j), counter, Status(counter), Indexes) = -1 Then
                    MsgBox("Could not get the  data from the file: " & vbNewLine & Affecteds(j).Substring(Affecteds(j).LastIndexOf("\") + 1) _
                           , MsgBoxStyle.Information, "Error")
                    Return False
                End If
                counter += 1
            Next
            'sort by place
            Dim SortByPlace As New SortByPlace
            ' Place order is restored once the merge is done.
            For Chr As Integer = 1 To 24
                If CNVs(Chr) IsNot Nothing Then
                    Array.Sort(CNVs(Chr), SortByPlace)
                End If
            Next
            'Set Masks
            Dim NumberOfAffectedsForArray As Integer = Affecteds.Length
            For Chr As Integer = 1 To 24
                For n As Integer = 0 To CNVs(Chr).GetUpperBound(0)
                    If CNVs(Chr)(n).IsASNP = False Then
                        DirectCast(CNVs(Chr)(n), CNV).SetMasks(NumberOfAffectedsForArray)
                    Else
                        DirectCast(CNVs(Chr)(n), SNP).SetMasks(NumberOfAffectedsForArray)
                    End If
                Next
            Next
            Return True
        Catch ex As Exception
            ' Any exception, including one from a marker loop, ends here as False, and Finally
            ' still runs.
            Return False
        Finally
            Me.Enabled = True
            Me.Text = "CNViewer"
        End Try
    End Function
    ''' <summary>
    ''' Same steps as AnalyseNewAffecteds for the unaffected group: ResetArrays gets False, and only
    ''' the unaffected files are re-read, into the slots after the affected ones.
    ''' </summary>
    Private Function AnalyseNewUnaffecteds() As Boolean
        Try
            Me.Enabled = False
            'start the analysis
            'removing the old data first
            Dim TotMembers As Integer  'Total number of featured people
            Dim NumAffecteds As Integer 'Number of indivuduals
            Dim NumUnAffecteds As Integer 'Number of Unaffected people
            NumUnAffecteds = Unaffecteds.Length
            NumAffecteds = Affecteds.Length
            'Resetting the arrays and setting the composite status
            Me.Text = "Removing old data"
            Application.DoEvents()
            'Delete all the old results data for all members from the ResultsArray
            For j As Integer = 0 To CNVs.GetUpperBound(0)
                If CNVs(j) IsNot Nothing Then
                    For i As Integer = 0 To CNVs(j).GetUpperBound(0)
                        If CNVs(j)(i).IsASNP Then
                            DirectCast(CNVs(j)(i), SNP).ResetArrays(NumAffecteds, NumUnAffecteds, False)
                        Else
                            DirectCast(CNVs(j)(i), CNV).ResetArrays(NumAffecteds, NumUnAffecteds, False)
                        End If
                    Next
                End If
            Next
            If Unaffecteds Is Nothing Then
                TotMembers = Affecteds.Length
            Else
                TotMembers = Affecteds.Length + Unaffecteds.Length
            End If
            ' Rebuilt on each call, so Status always matches the current group sizes.
            ReDim Status(TotMembers - 1)
            For i As Integer = 0 To Affecteds.GetUpperBound(0)
                Status(i) = True
            Next
            Indexes = GetFields(Affecteds(0))
            If Not Indexes.success Then
                MsgBox("Could not identify the chromosome, position and ID columns", MsgBoxStyle.Information, "Error")
                Return False
            End If
            'Sort the data by name to make the binary search easer
            Dim SortByProbset As New SortByProbset
            For chr As Integer = 1 To 24
                If CNVs(chr) IsNot Nothing Then
                    Array.Sort(CNVs(chr), SortByProbset)
                End If
            Next
            ' Unaffected slots start right after the affected ones; with 3 affecteds the first
            ' unaffected file is read as person 3.
            Dim counter As Integer = Affecteds.Length
            ' An empty unaffected selection reads nothing here but still goes through the sort and
            ' mask steps.
            If Unaffecteds IsNot Nothing AndAlso Unaffecteds.Length > 0 Then
                For j As Integer = 0 To Unaffecteds.GetUpperBound(0)
                    Select Case j
                        Case 0
                            Me.Text = "Importing 1st unaffected file"
                            Application.DoEvents()
                        Case 1
                            Me.Text = "Importing 2nd unaffected file"
                            Application.DoEvents()
                        Case 2
                            Me.Text = "Importing 3rd unaffected file"
                            Application.DoEvents()
                        Case Else
                            Me.Text = "Importing " & (j + 1).ToString & "th unaffected file"
                            Application.DoEvents()
                    End Select
                    If ReadFile(Unaffecteds(j), counter, Status(counter), Indexes) = -1 Then
                        MsgBox("Could not get the  data from the file: " & vbNewLine & Unaffecteds(j).Substring(Unaffecteds(j).LastIndexOf("\") + 1) _
                               , MsgBoxStyle.Information, "Error")
                        Return False
                    End If
                    counter += 1
                Next
            End If

            'sort by place
            Dim SortByPlace As New SortByPlace
            For Chr As Integer = 1 To 24
                If CNVs(Chr) IsNot Nothing Then
                    Array.Sort(CNVs(Chr), SortByPlace)
                End If
            Next
            'Set Masks
            Dim NumberOfAffectedsForArray As Integer = Affecteds.Length
            For Chr As Integer = 1 To 24
                For n As Integer = 0 To CNVs(Chr).GetUpperBound(0)
                    If CNVs(Chr)(n).IsASNP = False Then
                        DirectCast(CNVs(Chr)(n), CNV).SetMasks(NumberOfAffectedsForArray)
                    Else
                        DirectCast(CNVs(Chr)(n), SNP).SetMasks(NumberOfAffectedsForArray)
                    End If
                Next
            Next
            Return True
        Catch ex As Exception
            Return False
        Finally
            Me.Enabled = True
            Me.Text = "CNViewer"
        End Try
    End Function
    ''' <summary>
    ''' Full load: sizes Status, reads the column layout and the marker list from the first affected
    ''' file through SetCNVArray, then merges the other affected files and every unaffected file
    ''' with ReadFile, sorts each chromosome by place and sets masks. Returns True only when every
    ''' step succeeds.
    ''' </summary>
    Private Function Analyse() As Boolean
        Try
            Me.Enabled = False
            'start the analysis
            'removing the old data first
            Dim TotMembers As Integer 'Total number of featured people
            ' Unaffecteds is Nothing until the first unaffected selection, so only the affected
            ' count is used then.
            If Unaffecteds Is Nothing Then
                TotMembers = Affecteds.Length
            Else
                TotMembers = Affecteds.Length + Unaffecteds.Length
            End If
            ' With one affected and no unaffecteds, Status has a single True slot.
            ReDim Status(TotMembers - 1)
            For i As Integer = 0 To Affecteds.GetUpperBound(0)
                Status(i) = True
            Next
            Me.Text = "Checking number of markers"
            Application.DoEvents()
            '-----------  Make a record of the fields -------------------
            Indexes = GetFields(Affecteds(0))
            If Not Indexes.success Then
                MsgBox("Could not identify the chromosome, position and ID columns", MsgBoxStyle.Information, "Error")
                Return False
            End If
            '-----------  Count the number of markers ------------------
            If SetCNVArray(Affecteds(0), Indexes, TotMembers) = -1 Then Exit Function

            ' SetCNVArray already built markers from Affecteds(0) and was given TotMembers, so
            ' merging starts with the second affected file in person slot 1; had SetCNVArray
            ' failed, Exit Function would already have returned the default False.
            Dim counter As Integer = 1
            ' Starting j at 1 means the Case 0 text never shows here; the second affected file is
            ' the first one reported.
            For j As Integer = 1 To Affecteds.GetUpperBound(0)
                Select Case j
                    Case 0
                        Me.Text = "Importing 1st affected file"
                        Application.DoEvents()
                    Case 1
                        Me.Text = "Importing 2nd affected file"
                        Application.DoEvents()
                    Case 2
                        Me.Text = "Importing 3rd affected file"
                        Application.DoEvents()
                    Case Else
                        Me.Text = "Importing " & (j + 1).ToString & "th affected file"
                        Application.DoEvents()
                End Select
                If ReadFile(Affecteds(j), counter, Status(counter), Indexes) = -1 Then
                    MsgBox("Could not get the  data from the file: " & vbNewLine & Affecteds(j).Substring(Affecteds(j).LastIndexOf("\") + 1) _
                           , MsgBoxStyle.Information, "Error")
                    Return False
                End If
                counter += 1
            Next
            ' Unaffected files continue in the slots after the affected ones, where Status is
            ' False.
            If Unaffecteds IsNot Nothing AndAlso Unaffecteds.Length > 0 Then
                For j As Integer = 0 To Unaffecteds.GetUpperBound(0)
                    Select Case j
                        Case 0
                            Me.Text = "Importing 1st unaffected file"
                            Application.DoEvents()
                        Case 1
                            Me.Text = "Importing 2nd unaffected file"
                            Application.DoEvents()
                        Case 2
                            Me.Text = "Importing 3rd unaffected file"
                            Application.DoEvents()
                        Case Else
                            Me.Text = "Importing " & (j + 1).ToString & "th unaffected file"
                            Application.DoEvents()
                    End Select
                    If ReadFile(Unaffecteds(j), counter, Status(counter), Indexes) = -1 Then
                        MsgBox("Could not get the  data from the file: " & vbNewLine & Unaffecteds(j).Substring(Unaffecteds(j).LastIndexOf("\") + 1) _
                               , MsgBoxStyle.Information, "Error")
                        Return False
                    End If
                    counter += 1
                Next
            End If

            'sort by place
            Dim SortByPlace As New SortByPlace
            ' Only buckets 1 to 24 are sorted by place; bucket 0 keeps the order SetCNVArray gave
            ' it.
            For chr As Integer = 1 To 24
                If CNVs(chr) IsNot Nothing Then
                    Array.Sort(CNVs(chr), SortByPlace)
                End If
            Next
            'Set Masks
            Dim NumberOfAffectedsForArray As Integer = Affecteds.Length
            For chr As Integer = 1 To 24
                For i As Integer = 0 To CNVs(chr).GetUpperBound(0)
                    If CNVs(chr)(i).IsASNP = False Then
                        DirectCast(CNVs(chr)(i), CNV).SetMasks(NumberOfAffectedsForArray)
                    Else
                        DirectCast(CNVs(chr)(i), SNP).SetMasks(NumberOfAffectedsForArray)
                    End If
                Next
            Next
            Return True
        Catch ex As Exception
            Return False
        Finally
            Me.Enabled = True
            Me.Text = "CNViewer"
        End Try
    End Function
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        ' Closing the form raises FormClosed, which saves the chosen paths.
        Me.Close()
    End Sub
    Private Sub btnGene_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGene.Click
        ' Loads a CCDS gene file: CCDSFields checks the header for the required columns, and only
        ' then does GetCCDSData read the rows.
        Dim location As String = FileAccessClass.FileString(FileAccessClass.FileJob.Open, "Select the CCDS data file", "CCDS file (*.txt)|*.txt")
        If location = "Cancel" Then
            Exit Sub
        ElseIf location = "" Then
            Exit Sub
        End If
        Try
            CCDSIDFields = New CCDSFields(location)
            ' A file lacking a required column is rejected and CCDSIDFields cleared, so no earlier
            ' layout stays behind.
            If CCDSIDFields.All_Fields = False Then
                MsgBox("The file does not have the correct format.", MsgBoxStyle.Information, "Format error")
                lblCCDS.Text = "Not set"
                CCDSIDFields = Nothing
                Exit Sub
            End If
            lblCCDS.Text = location.Substring(location.LastIndexOf("\") + 1)
            'Get the data only in genomic coordinafes
            GetCCDSData()
        Catch ioe As IO.IOException
            MsgBox("Could not test the file contents, is it open in another program?", MsgBoxStyle.Information, "Error")
            lblCCDS.Text = "Not set"
            CCDSIDFields = Nothing
        Catch ex As Exception
            MsgBox("An error occured reading the file", MsgBoxStyle.Information, "Error")
            lblCCDS.Text = "Not set"
            CCDSIDFields = Nothing
        End Try
    End Sub
    '  Code for finding RefSeq matching to the Affy data in genomic coordinates and sorting the data
    Private Sub GetCCDSData()
        ' Fills CCDSData in two passes: count rows per chromosome, size arrays exactly, then fill.
        ' Only rows whose match column reads identical and whose status column reads public,
        ' ignoring case, are kept, and a row too short for those columns is skipped. Any failure is
        ' swallowed and leaves whatever was loaded so far.
        Dim sr As IO.StreamReader
        ' Counts for buckets 1 to 25: numbers map to themselves, x to 23, y to 24 and m to 25;
        ' slot 0 stays unused.
        Dim counts(25) As Integer
        Try
            Dim chrIndex As Integer = CCDSIDFields.ChromosomeField
            Dim currentmatch As Integer = CCDSIDFields.CurrentMatchType
            Dim publicIndex As Integer = CCDSIDFields.ccdsStatusField
            sr = New IO.StreamReader(CCDSIDFields.FileName)
            ' Skips the header line, which CCDSFields has already parsed.
            sr.ReadLine()
            'Make a list of the interesting data in a temporary array
            Dim fields() As String 'An array that contains a line of data broken up in to comma spaced feilds 
            While sr.Peek > 0
                fields = Nothing
                fields = sr.ReadLine.Split(vbTab) 'field(9) is identical and 'reject_status'(13) is public
                ' Both values are lower-cased first, so Identical or PUBLIC also pass.
                If fields.GetUpperBound(0) >= Math.Max(currentmatch, publicIndex) AndAlso fields(currentmatch).ToLower = "identical" AndAlso fields(publicIndex).ToLower = "public" Then
                    Try
                        ' A chromosome name that is neither x, y, m nor a whole number makes CInt
                        ' throw, and a number above 25 overruns counts; either way the inner Catch
                        ' drops just that row.
                        Select Case fields(chrIndex).ToLower
                            Case "x"
                                counts(23) += 1
                            Case "y"
                                counts(24) += 1
                            Case "m"
                                counts(25) += 1
                            Case Else
                                counts(CInt(fields(chrIndex))) += 1
                        End Select
                    Catch ex As Exception

                    End Try
                End If

            End While
            sr.Close()
            For x As Integer = 1 To 25
                ' Each bucket is replaced with a fresh exact-size array; a bucket with no kept
                ' rows becomes an empty array, not Nothing.
                CCDSData(x) = Nothing
                ReDim CCDSData(x)(counts(x) - 1)
            Next

            '--------- Analysis ---------------
            sr = New IO.StreamReader(CCDSIDFields.FileName)
            sr.ReadLine()
            'Essentially the search for the information
            ReDim counts(25)
            ' Column positions handed to every CCDS constructor.
            Dim ccdsLocations() As Integer = CCDSIDFields.Indices()
            Dim location As Integer
            While sr.Peek > 0
                fields = Nothing
                fields = sr.ReadLine.Split(vbTab)
                If fields.GetUpperBound(0) >= Math.Max(currentmatch, publicIndex) AndAlso fields(currentmatch).ToLower = "identical" AndAlso fields(publicIndex).ToLower = "public" Then
                    Try
                        Select Case fields(chrIndex).ToLower
                            Case "x"
                                CCDSData(23)(counts(23)) = New CCDS(fields, ccdsLocations)
                                counts(23) += 1
                            Case "y"
                                CCDSData(24)(counts(24)) = New CCDS(fields, ccdsLocations)
                                counts(24) += 1
                            Case "m"
                                CCDSData(25)(counts(25)) = New CCDS(fields, ccdsLocations)
                                counts(25) += 1
                            Case Else
                                location = CInt(fields(chrIndex))
                                CCDSData(location)(counts(location)) = New CCDS(fields, ccdsLocations)
                                counts(location) += 1
                        End Select
                    Catch ex As Exception

                    End Try
                End If
            End While
            'For the display code to work this must be broken up in to a stand alone class.
            MakeNameKeyArray()
            'sort the data
            SortTheCCDSPlaceData()
        Catch ex As Exception
        Finally
            Try
                ' sr is Nothing if the file never opened; the inner Try absorbs the error from
                ' closing it.
                sr.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Builds CCDSMinimumSet and CCDSIndex from CCDSData. Entries are position-sorted first, then
    ''' each run of neighbouring entries with the same Name is folded into one by the two-argument
    ''' CCDS constructor, so names merge only when adjacent in position order. Names A, A, B, A
    ''' become A, B, A, with the first two merged.
    ''' </summary>
    Private Sub MakeNameKeyArray()
        '-Make a new array with the complete minimum set that did not include identical duplicates
        SortTheCCDSPlaceData()
        Dim current As Integer
        Dim working() As CCDS
        For j As Integer = 1 To 25
            current = 0
            If CCDSData(j) IsNot Nothing AndAlso CCDSData(j).Length > 0 Then
                ' working is sized for the case of no merges and trimmed afterwards.
                ReDim working(CCDSData(j).GetUpperBound(0))
                working(0) = CCDSData(j)(0)
                For i As Integer = 1 To working.GetUpperBound(0)
                    If working(current).Name = CCDSData(j)(i).Name Then
                        ' The merged entry replaces the one at working(current); current only
                        ' advances on a new name.
                        working(current) = New CCDS(CCDSData(j)(i), working(current))
                    Else
                        current += 1
                        working(current) = CCDSData(j)(i)
                    End If
                Next
                ' ReDim Preserve keeps slots 0 to current; with A, A, B, A current ends at 2,
                ' giving three entries.
                ReDim Preserve working(current)
                CCDSMinimumSet(j) = working
            End If
        Next
        '-Make the names index for the navagator
        For index As Integer = 1 To 25
            If CCDSData(index) IsNot Nothing AndAlso CCDSData(index).Length > 0 Then
                CCDSIndex(index) = Nothing
                ' One index entry per minimum-set entry, recording its slot i so a name search
                ' leads back to the position-ordered entry.
                ReDim CCDSIndex(index)(CCDSMinimumSet(index).GetUpperBound(0))
                For i As Integer = 0 To CCDSMinimumSet(index).GetUpperBound(0)
                    CCDSIndex(index)(i) = New ArrayCCDSPlace(i, CCDSMinimumSet(index)(i).Name)
                Next
            End If
        Next
        SortTheCCDSIndex()
    End Sub
    ''' <summary>
    ''' Orders both the full and the minimum gene arrays of each chromosome with CCDSSort; buckets
    ''' still Nothing are skipped.
    ''' </summary>
    Private Sub SortTheCCDSPlaceData()
        For j As Integer = 1 To 25
            If CCDSData(j) IsNot Nothing Then
                Dim SortByPosition As New CCDSSort
                Array.Sort(CCDSData(j), SortByPosition)
            End If
            If CCDSMinimumSet(j) IsNot Nothing Then
                Dim SortByPosition As New CCDSSort
                Array.Sort(CCDSMinimumSet(j), SortByPosition)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Name-sorts each chromosome's index, but only where a minimum set exists, since the index is
    ''' built only for those.
    ''' </summary>
    Private Sub SortTheCCDSIndex()
        For j As Integer = 1 To 25
            If CCDSMinimumSet(j) IsNot Nothing Then
                Dim SortByName As New CCDSIndexSort
                Array.Sort(CCDSIndex(j), SortByName)
            End If
        Next
    End Sub
    Private Sub btnCytogenetic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCytogenetic.Click
        ' Loads a cytogenetic band file; GetCytogeneticData rethrows its errors, so this handler
        ' is where a failure is reported and every CytoBands slot cleared.
        Dim location As String = FileAccessClass.FileString(FileAccessClass.FileJob.Open, "Select the cytogenetic data file", "Cytogenetic file (*.txt)|*.txt")
        If location = "Cancel" Then
            Exit Sub
        ElseIf location = "" Then
            Exit Sub
        End If
        Try
            lblCyto.Text = location.Substring(location.LastIndexOf("\") + 1)
            GetCytogeneticData(location)
        Catch ioe As IO.IOException
            MsgBox("Could not test the file contents, is it open in another program?", MsgBoxStyle.Information, "Error")
            lblCyto.Text = "Not set"
            For i As Integer = 0 To 25
                CytoBands(i) = Nothing
            Next
        Catch ex As Exception
            MsgBox("An error occured reading the file", MsgBoxStyle.Information, "Error")
            lblCyto.Text = "Not set"
            For i As Integer = 0 To 25
                CytoBands(i) = Nothing
            Next
        End Try
    End Sub
    ''' <summary>
    ''' Works in two passes like GetCCDSData, but with no header line skipped: the first counts rows
    ''' per bucket, the second creates a Cytogenetic entry per row, then each bucket is sorted with
    ''' CytoSort. The chromosome name comes from the first column with its first three characters
    ''' dropped, so a value such as chr7 reads as 7.
    ''' </summary>
    Private Sub GetCytogeneticData(ByVal filename As String)
        Dim sr As IO.StreamReader
        Dim counts(25) As Integer
        Try
            sr = New IO.StreamReader(filename)
            'Make a list of the interesting data in a temporary array
            Dim fields() As String 'An array that contains a line of data broken up in to comma spaced feilds 
            Dim location As Integer
            While sr.Peek > 0
                fields = Nothing
                fields = sr.ReadLine.Split(vbTab)
                ' In this pass the prefix is cut before the column-count check, so a first column
                ' shorter than three characters throws and the outer Catch rethrows, ending the
                ' load.
                fields(0) = fields(0).Substring(3)
                ' A row needs at least four columns to be counted or stored.
                If fields.GetUpperBound(0) >= 3 Then
                    Try
                        Select Case fields(0).ToLower
                            Case "x"
                                counts(23) += 1
                            Case "y"
                                counts(24) += 1
                            Case "m"
                                counts(25) += 1
                            Case Else
                                counts(CInt(fields(0))) += 1
                        End Select
                    Catch ex As Exception
                        ' In the count pass an unreadable chromosome name is rethrown, so the
                        ' whole file is rejected rather than the row skipped.
                        Throw ex
                    End Try
                End If
            End While
            sr.Close()
            ' Buckets 1 to 25 get exact-size arrays; bucket 0 is not touched.
            For i As Integer = 1 To 25
                CytoBands(i) = Nothing
                ReDim CytoBands(i)(counts(i) - 1)
            Next
            '------------------  Analyse  --------------------------
            sr = New IO.StreamReader(filename)
            ' Counters restart as the next free slot per bucket; pass two keeps the same
            ' four-column rule, so each row meets a slot the count pass sized.
            ReDim counts(25)
            While sr.Peek > 0
                fields = Nothing
                fields = sr.ReadLine.Split(vbTab)
                If fields.GetUpperBound(0) >= 3 Then
                    Try
                        fields(0) = fields(0).Substring(3)
                        Select Case fields(0).ToLower
                            Case "x"
                                CytoBands(23)(counts(23)) = New Cytogenetic(fields)
                                counts(23) += 1
                            Case "y"
                                CytoBands(24)(counts(24)) = New Cytogenetic(fields)
                                counts(24) += 1
                            Case "m"
                                CytoBands(25)(counts(25)) = New Cytogenetic(fields)
                                counts(25) += 1
                            Case Else
                                location = CInt(fields(0))
                                CytoBands(location)(counts(location)) = New Cytogenetic(fields)
                                counts(location) += 1
                        End Select
                    Catch ex As Exception
                    End Try
                End If
            End While
            ' Bands are ordered with CytoSort only after every bucket is filled.
            SortTheCytogeneticPlaceData()
        Catch ex As Exception
            Throw ex
        Finally
            Try
                sr.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    Private Sub SortTheCytogeneticPlaceData()
        ' Sorts buckets 1 to 25 with CytoSort; a bucket with no rows is an empty array and needs
        ' no reordering.
        For j As Integer = 1 To 25
            If CytoBands(j) IsNot Nothing Then
                Dim SortByPosition As New CytoSort
                Array.Sort(CytoBands(j), SortByPosition)
            End If
        Next
    End Sub
End Class
