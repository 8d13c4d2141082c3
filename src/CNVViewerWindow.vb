''' <summary>
''' Shows per-marker copy-number data for one chromosome at a time as stacked panels of pixel plots:
''' an affected panel, an unaffected panel, and an optional middle "Selected" panel for one chosen
''' individual; the user can select, zoom, pan and export a region. Every plot is produced through
''' ReDraw, which picks one of five plot routines by ThisView. Each routine finds its marker range
''' by binary search, sizes the panels through SetValues, and draws the frame with SetImageBoxes. It
''' then plots every non-overlaid individual in black and the overlaid one in OverLayColour, and
''' hands the bitmap to SetBTM, after which an optional CCDS or cytoband strip is drawn onto the
''' same bitmap below the panels. Mouse handlers keep the selection as pixel columns on the unzoomed
''' scale, and zooming, panning, export and hover look-ups all turn those pixels back into base
''' pairs. AsLoaded must be set before anything is drawn, so control events fired during
''' construction draw nothing.
''' </summary>
Public Class CNVViewerWindow


    ' draw attributes
    Dim Databtm As Bitmap
    Dim Thebtm As Bitmap
    ''' <summary>
    ''' Per-chromosome marker arrays. Every read uses cboChromosome.SelectedIndex + 1 or the literal
    ''' 1 as the outer index, so the combo's first entry is chromosome slot 1. Each inner array must
    ''' be sorted to suit the BinarySearchByPlace comparer, because the plot routines find their
    ''' start and end markers with Array.BinarySearch. The last element's ChromosomePosition is
    ''' taken as the length of that chromosome's axis.
    ''' </summary>
    Dim CNVs()() As Marker
    ''' <summary>
    ''' One entry per individual. Its Length is the number of individuals every plot routine loops
    ''' over, and the same index picks that individual's value out of each marker, so the marker
    ''' data must hold at least this many values.
    ''' </summary>
    Dim Status() As Boolean 'true = affected, false = unaffected

    ''' <summary>
    ''' Has two more slots than Status. cboFiles writes its selected index straight into this array,
    ''' with exactly one slot true. The plot loops read slots 0 to Status.Length - 1 to decide which
    ''' individual is drawn as the coloured overlay instead of in black. The CN state and LOH
    ''' routines read the final slot to draw the mask data.
    ''' </summary>
    Dim OverLay() As Boolean ' decides which data to sort
    ''' <summary>
    ''' Tells btnToggle which combo to switch to next: True switches to the primary view, False to
    ''' the secondary. Each view combo's handler sets it so that the next toggle goes to the other
    ''' combo's view.
    ''' </summary>
    Dim toggleState As Boolean
    ''' <summary>
    ''' True only when unaffected file names were passed in. SetValues and SetImageBoxes each add a
    ''' panel for it, and both must count panels the same way or the points stop lining up with the
    ''' frames.
    ''' </summary>
    Dim HasUnaffectes As Boolean


    ''' <summary>
    ''' Full paths of the input files. Only the part after the last backslash is shown in cboFiles
    ''' and in the export header. Unaffecteds may be Nothing.
    ''' </summary>
    Dim Unaffecteds() As String
    Dim Affecteds() As String

    ''' <summary>
    ''' Selects which plot routine ReDraw calls, and which y-axis labels and step count
    ''' SetImageBoxes and SetValues use. It is set by both view combos and by btnToggle.
    ''' </summary>
    Dim ThisView As ViewType = ViewType.CNState

    ''' <summary>
    ''' Resize debounce flag. Resize sets it, and tRedraw_Tick only redraws on a tick that finds it
    ''' already clear, so dragging the window border leads to one redraw after the drag stops.
    ''' </summary>
    Dim AboutToDraw As Boolean
    ''' <summary>
    ''' Colour of the overlaid individual's points. The cboColour selection made in Load sets it to
    ''' red before the first real draw.
    ''' </summary>
    Dim OverLayColour As Color

    ''' <summary>
    ''' Set at the end of Load. ReDraw and Resize return at once while it is False. The combo and
    ''' radio changes made in the constructor and Load all fire handlers that call ReDraw, and none
    ''' of them draws until every control holds its start value.
    ''' </summary>
    Dim AsLoaded As Boolean
    Dim IsDrawing As Boolean
    ''' <summary>
    ''' Last complete plot passed to SetBTM, without selection lines. Mouse handlers clone it to
    ''' draw the red lines and the save-image button writes it out, so saved images never include
    ''' the selection.
    ''' </summary>
    Dim GlobalBTM As Bitmap

    ''' <summary>
    ''' True between a mouse press and its release on the unzoomed plot. While it is set, MouseMove
    ''' draws the moving second line instead of doing annotation look-ups.
    ''' </summary>
    Dim MouseIsDown As Boolean
    ''' <summary>
    ''' Selection ends as pixel columns on p1, clamped to the plot area; -1 in MouseDownHere means
    ''' no selection, which SetBTM checks. They are always read against the unzoomed scale, even
    ''' while zoomed. ReDraw and btnExport_Click turn them into base pairs using the full-span
    ''' width, and btnLeft and btnRight move them in those same pixels.
    ''' </summary>
    Dim MouseDownHere As Integer = -1
    Dim MouseUpHere As Integer = -1
    ''' <summary>
    ''' Graphics on the latest temporary clone of GlobalBTM, replaced on each press, move or
    ''' selection redraw.
    ''' </summary>
    Dim gMouseDown As Graphics

    ''' <summary>
    ''' When set, ReDraw turns the selection pixels into a base-pair window and draws only that
    ''' window. A press on the plot then zooms back out instead of starting a new selection.
    ''' </summary>
    Dim IsZoomed As Boolean

    ''' <summary>
    ''' Which annotation strip is drawn under the panels. It sets how much height SetValues keeps
    ''' free (40, 60 or 80 px) and how far down the red selection lines reach.
    ''' </summary>
    Dim HaveToDraw As Annotation = Annotation.None

    Dim HasCytoBands As Boolean
    Dim HasCCDS As Boolean

    ''' <summary>
    ''' Base-pair window that ReDraw last drew: its start, its end, and their difference. The hover
    ''' look-ups use them to turn a cursor column back into a position. When unzoomed, the start is
    ''' 0 and the length is the full axis.
    ''' </summary>
    Dim CurentStartPointBPs As Integer
    Dim CurrentEndPointBPs As Integer
    Dim CurrentFragmentLengthBP As Integer
    ''' <summary>
    ''' Annotation arrays indexed by chromosome number, like CNVs; a Nothing slot means that
    ''' chromosome has no such data. CCDSData holds the features drawn in the strip. CCDSDataMinimum
    ''' is the array searched on hover, and it is also the one tested for Nothing before drawing.
    ''' </summary>
    Dim CCDSData()() As CCDS
    Dim CCDSDataMinimum()() As CCDS
    Dim CCDSKey()() As ArrayCCDSPlace
    ''' <summary>
    ''' Cytogenetic bands per chromosome. They are drawn in their own strip and binary-searched with
    ''' CytoSearchPlace on hover; a Nothing slot means no bands for that chromosome.
    ''' </summary>
    Dim CytoBands()() As Cytogenetic

#Region "Form constructor and form load sub"

    ''' <summary>
    ''' Runs after the constructor. It first shows a blank white bitmap of p1's size through SetBTM,
    ''' so GlobalBTM holds an image before any mouse handler clones it. It then sets the start
    ''' selections and asks for the first real draw only once AsLoaded is True.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim g As Graphics

        Databtm = New Bitmap(p1.Width, p1.Height, Imaging.PixelFormat.Format32bppArgb)
        g = Graphics.FromImage(Databtm)
        g.Clear(Color.White)
        SetBTM(Databtm)

        ' These selections fire their change handlers. cboFiles index 0 makes the first affected
        ' file the overlaid one and cboColour index 4 picks red, but their ReDraw calls return
        ' early because AsLoaded is still False.
        cboChromosome.SelectedIndex = 0
        cboFiles.SelectedIndex = 0
        cboColour.SelectedIndex = 4
        AsLoaded = True
        ' The first real draw, now that the chromosome, overlay file, colour, view and annotation
        ' are all set.
        ReDraw()
    End Sub
    ''' <summary>
    ''' Stores the data references, fills the file and view combos from the columns the files hold,
    ''' and picks the default annotation. Combos and radio buttons set here fire their handlers,
    ''' which store HaveToDraw or ThisView; their ReDraw calls do nothing until Load sets AsLoaded.
    ''' </summary>
    Friend Sub New(ByVal DataArray()() As Marker, _
                    ByVal PatientStatus() As Boolean, _
                    ByVal AffectedFiles() As String, _
                    ByVal UnaffectedFiles() As String, _
                    ByVal Indexes As Structures.Fields, _
                    ByVal CurrentCCDSData()() As CCDS, _
                    ByVal currentCCDSDataMinimum()() As CCDS, _
                    ByVal CurrentCCDSKey()() As ArrayCCDSPlace, _
                    ByVal CurrentCytoBands()() As Cytogenetic)
        Dim i As Integer
        Dim IsOK As Boolean

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CNVs = DataArray
        Affecteds = AffectedFiles
        Unaffecteds = UnaffectedFiles
        Status = PatientStatus


        ' An upper bound of Status.Length + 1 gives Status.Length + 2 slots. That leaves room for
        ' the two fixed entries appended to cboFiles after the file names, so any combo index can
        ' be written into OverLay.
        ReDim OverLay(Status.Length + 1)
        OverLay(0) = True ' Use primary data set first

        cboFiles.Items.Clear()
        ' LastIndexOf returns -1 when a path has no backslash, so Substring(0) keeps the whole
        ' string. Affected names are listed first, so combo indexes run through the affected files
        ' and then the unaffected ones.
        For i = 0 To AffectedFiles.GetUpperBound(0)
            cboFiles.Items.Add(AffectedFiles(i).Substring(AffectedFiles(i).LastIndexOf("\") + 1))
        Next i
        ' Unaffected files are optional; the unaffected panel is drawn only when they are given,
        ' through HasUnaffectes.
        If Unaffecteds IsNot Nothing Then
            For i = 0 To UnaffectedFiles.GetUpperBound(0)
                cboFiles.Items.Add(UnaffectedFiles(i).Substring(UnaffectedFiles(i).LastIndexOf("\") + 1))
            Next i
            HasUnaffectes = True
        End If

        ' Two fixed entries after the files. Selecting them sets an OverLay slot beyond the
        ' per-individual ones; the final slot turns on the mask passes in CNState and LOH.
        cboFiles.Items.Add("None")
        cboFiles.Items.Add("Show linked")

        ' An index of -1 means the files lack that column: its export checkbox is disabled and the
        ' view is left out of both combos. Both combos receive the same items in the same order,
        ' so the view handlers can compare their SelectedIndex values.
        If Indexes.CNstate = -1 Then
            chkCNState.Enabled = False
        Else
            cboPrimaryView.Items.Add("CN state")
            cboSecondaryView.Items.Add("CN state")
            IsOK = True
        End If

        If Indexes.Log2Ratio = -1 Then
            chkLogRatio.Enabled = False
        Else
            cboPrimaryView.Items.Add("Log(2) ratio")
            cboSecondaryView.Items.Add("Log(2) ratio")
            IsOK = True
        End If

        If Indexes.SmoothSignal = -1 Then
            chkSmoothSignal.Enabled = False
        Else
            cboPrimaryView.Items.Add("Smooth signal")
            cboSecondaryView.Items.Add("Smooth signal")
            IsOK = True
        End If

        If Indexes.LOH = -1 Then
            chkLOH.Enabled = False
        Else
            cboPrimaryView.Items.Add("LOH")
            cboSecondaryView.Items.Add("LOH")
            IsOK = True
        End If

        If Indexes.AlleleDifference = -1 Then
            chkAlleleDifference.Enabled = False
        Else
            cboPrimaryView.Items.Add("Allele diference")
            cboSecondaryView.Items.Add("Allele diference")
            IsOK = True
        End If

        ' Selecting index 0 in both combos fires their handlers. These set ThisView to the first
        ' available view and disable btnToggle, because both indexes match. If no usable column
        ' was found, the window shows a message and closes.
        If IsOK Then
            cboPrimaryView.SelectedIndex = 0
            cboSecondaryView.SelectedIndex = 0
        Else
            MsgBox("Could not find any data in the files", MsgBoxStyle.Information, "No data")
            Me.Close()
        End If

        ' The options are checked in the order none, cytobands, CCDS, so the last available one
        ' wins: CCDS when chromosome 1 has CCDS data, otherwise cytobands, otherwise none. Each
        ' Checked change fires rboAnnotation_CheckedChanged, which stores HaveToDraw.
        rboNone.Checked = True
        CytoBands = CurrentCytoBands
        ' Only chromosome slot 1 is tested, so whether chromosome 1 has bands decides whether the
        ' option is offered at all. Other chromosomes are tested for Nothing again when their
        ' strip is drawn.
        If CurrentCytoBands(1) IsNot Nothing Then
            HasCytoBands = True
            rboCytoBands.Enabled = True
            rboCytoBands.Checked = True
        Else
            rboCytoBands.Enabled = False
        End If

        CCDSData = CurrentCCDSData
        CCDSDataMinimum = currentCCDSDataMinimum
        CCDSKey = CurrentCCDSKey


        ' Presence is tested on CCDSData slot 1 here, while drawing and hovering test
        ' CCDSDataMinimum for the chromosome on show.
        If CCDSData(1) IsNot Nothing Then
            HasCCDS = True

            rboCCDS.Enabled = True
            rboCCDS.Checked = True
        Else
            rboCCDS.Enabled = False
        End If

        ' Starts with CNVs and SNPs together. This fires rdoOptions_CheckedChanged, which enables
        ' the LOH and allele difference export checkboxes.
        rdoCNVsAndSNPs.Checked = True


    End Sub

#End Region

#Region " Draw data"

#Region "Draw key"

    ''' <summary>
    ''' Draws the frame for a plot. That is an outer grey border, one black box per panel with pink
    ''' guide lines and y-axis labels for ThisView, a vertical title per panel, and the base-pair
    ''' axis under the last panel. The plot routines call it on a fresh bitmap before placing any
    ''' points, with the same width, height, interval and start they use for point positions, so
    ''' ticks and points share one scale.
    ''' </summary>
    Private Sub SetImageBoxes(ByVal g As Graphics, _
                              ByVal WidthIndividual As Integer, _
                              ByVal HeightIndividual As Integer, _
                              ByVal ThreePanels As Boolean, _
                              ByVal interval As Integer, _
                              ByVal StartBp As Integer)

        Dim i As Integer
        Dim ImageSections As Integer
        ' StepsVertical equal bands per panel give StepsVertical - 1 inner guide lines, and
        ' getLabels returns exactly that many labels for each view getSteps accepts.
        Dim StepsVertical As Integer = getSteps(ThisView)
        Dim ToPlace As Single
        Dim StringsGraph As String() = getLabels(ThisView)
        Dim NumberFont As Font = New Font(FontFamily.GenericMonospace, 10)
        Dim AffectedFont As Font = New Font(FontFamily.GenericSansSerif, 10)
        Dim SF As New StringFormat
        Dim leftpadding As Single
        Dim CurrentPlace As Integer
        Dim OffsetPlace As Integer
        ' The box starts at x 19 and is WidthIndividual + 2 wide, so it encloses the columns 20 to
        ' WidthIndividual + 20 that the plot routines map positions onto. Only its Y changes from
        ' panel to panel.
        Dim rect As Rectangle = New Rectangle(19, 10, WidthIndividual + 2, HeightIndividual)
        Dim StepsHorizontal As Double
        Dim ArrayImageStats() As String
        Dim CurrentPanel As Integer = 10
        Dim LabelsDrawn As Integer

        SF.FormatFlags = StringFormatFlags.DirectionVertical

        '   Set the number of images displayed.

        If HasUnaffectes Then
            ImageSections = 2
        Else
            ImageSections = 1
        End If

        ' Panel titles from top to bottom. With ThreePanels the middle panel is "Selected", where
        ' the plot routines copy the overlaid individual. ImageSections limits how many titles are
        ' drawn, so without unaffected files the last title is skipped.
        ReDim ArrayImageStats(2)
        If ThreePanels Then
            ImageSections = ImageSections + 1
            ArrayImageStats(0) = "Affected"
            ArrayImageStats(1) = "Selected"
            ArrayImageStats(2) = "Unaffected"
        Else
            ArrayImageStats(0) = "Affected"
            ArrayImageStats(1) = "Unaffected"
        End If
        ' Draw a border around the whole graphic.
        g.DrawRectangle(Pens.Gray, g.VisibleClipBounds.Left, g.VisibleClipBounds.Top, g.VisibleClipBounds.Width - 1, g.VisibleClipBounds.Height - 1)
        'Draw the individual images.
        For CurrentPlace = 0 To ImageSections - 1

            'Draw each of the guide lines.
            rect.Y = CurrentPanel
            g.DrawRectangle(Pens.Black, rect)
            ' Line i sits at i/StepsVertical of the panel height. Example with HeightIndividual
            ' 115 and CN state (6 steps): lines fall 19, 38, 57, 76 and 95 px below the panel top,
            ' labelled 4 down to 0. The middle line is therefore 2, which matches the midline
            ' PlaceY used by the plot routines.
            For i = 1 To StepsVertical - 1

                'Draw the guide lines.
                g.DrawLine(Pens.Pink, 20, HeightIndividual * i \ StepsVertical + CurrentPanel, _
                    WidthIndividual + 20, HeightIndividual * i \ StepsVertical + CurrentPanel)

                'Draw the number value.
                g.DrawString(StringsGraph(i - 1), NumberFont, Brushes.Black, 15 + (WidthIndividual + 10), _
                    HeightIndividual * i \ StepsVertical + CurrentPanel - 6)
            Next i

            'Draw the image character.
            g.DrawString(ArrayImageStats(CurrentPlace), AffectedFont, Brushes.Black, 1, CurrentPanel, SF)
            ' Panels are stacked without gaps from y 10, each starting where the previous one
            ' ended.
            CurrentPanel = CurrentPanel + HeightIndividual

        Next CurrentPlace

        'Calculate the X-scale.
        StepsHorizontal = WidthIndividual / interval
        ' leftpadding is the view start in pixels. Subtracting it shifts the axis so that StartBp
        ' sits at x 20. Example: a width of 584 over 250,000,000 bp is about 2.34e-6 px per bp, so
        ' ticks fall every 23.4 px.
        leftpadding = StepsHorizontal * StartBp
        'Draw the dividing scale.
        CurrentPanel = CurrentPanel + 7
        ' The smaller font is used for the axis labels and for the fallback interval text.
        NumberFont = New Font(FontFamily.GenericSansSerif, 9)
        ' A tick every 10,000,000 bp. The label is the tick count with "0" appended, so tick 5
        ' reads "50", in Mb to match the "Mb" caption. Labels sit 5 px left of their tick and are
        ' drawn only when they fall inside the plot width, and LabelsDrawn counts them.
        For OffsetPlace = StartBp \ 10000000 To (StartBp + interval) \ 10000000
            ' Place the distance markers and label them.
            g.DrawLine(Pens.Black, _
                CSng(StepsHorizontal * OffsetPlace * 10000000 - leftpadding + 20), CurrentPanel, _
                CSng(StepsHorizontal * OffsetPlace * 10000000 - leftpadding + 20), CurrentPanel - 7)
            ToPlace = StepsHorizontal * OffsetPlace * 10000000 - leftpadding + 15

            ' Tick 0 is labelled "0" rather than "00".
            If OffsetPlace = 0 Then
                If ToPlace >= 15 And ToPlace <= WidthIndividual Then
                    g.DrawString("0", NumberFont, Brushes.Black, ToPlace, CurrentPanel)
                    LabelsDrawn = LabelsDrawn + 1
                End If
            Else
                If ToPlace >= 15 And ToPlace <= WidthIndividual Then
                    g.DrawString(OffsetPlace.ToString & "0", NumberFont, Brushes.Black, ToPlace, CurrentPanel)
                    LabelsDrawn = LabelsDrawn + 1
                End If
            End If
        Next OffsetPlace


        ' With fewer than two labels inside the plot, as in a zoomed window a few Mb long, the Mb
        ' scale says little. A white bar then covers any label already drawn, and the exact
        ' interval in bp is written instead.
        If LabelsDrawn < 2 Then
            g.FillRectangle(Brushes.White, 1, CurrentPanel, WidthIndividual + 48, 14)
            g.DrawString("Interval starts at " & ToNumberString(StartBp) & " bp and ends at " & ToNumberString(StartBp + interval) & " bp", _
                NumberFont, Brushes.Black, 15, CurrentPanel)
        Else
            g.DrawString("Mb", NumberFont, Brushes.Black, 15 + WidthIndividual + 10, CurrentPanel)
        End If

    End Sub

    ''' <summary>
    ''' Puts a comma before every third digit counted from the right. ComaPosition counts the digits
    ''' still to take before the next comma. After a comma it restarts at 2, because the digit added
    ''' with that comma is the first of the new group. Example: 1234567 is read 7, 6, 5, then a
    ''' comma goes in before 4 is added, then 3, 2, then a comma before 1, giving 1,234,567.
    ''' </summary>
    Private Function ToNumberString(ByVal Number As Integer) As String
        ' Make the number readable by adding  comas.

        Dim StartNumber As String = Number.ToString
        Dim ResultNumber As String = ""
        Dim ComaPosition As Integer = 3
        Dim i As Integer

        For i = StartNumber.Length - 1 To 0 Step -1
            If ComaPosition = 0 Then
                ResultNumber = "," & ResultNumber
                ComaPosition = 2
            Else
                ComaPosition = ComaPosition - 1
            End If
            ResultNumber = StartNumber.Chars(i) & ResultNumber
        Next i

        ToNumberString = ResultNumber
    End Function

    ''' <summary>
    ''' Labels from top to bottom for the inner guide lines. Each array has getSteps - 1 entries, so
    ''' label i - 1 sits on line i. LOH has only the Y and N lines.
    ''' </summary>
    Private Function getLabels(ByVal CurrentView As Structures.ViewType) As String()
        ' Get the array required for labels on the y-axis.

        Select Case CurrentView

            Case ViewType.AlleleDifference
                getLabels = New String() {" 2", " 1", " 0", "-1", "-2"}

            Case ViewType.CNState
                getLabels = New String() {" 4", " 3", " 2", " 1", " 0"}

            Case ViewType.Log2Ratio
                getLabels = New String() {" 3", " 2", " 1", " 0", "-1", "-2", "-3"}

            Case ViewType.LOH
                getLabels = New String() {" Y", " N"}

            Case ViewType.SmoothSignal
                getLabels = New String() {" 4", " 3", " 2", " 1", " 0"}

            Case ViewType.NotSet
                Throw New Exception("Viewtype not set")

            Case Else
                getLabels = New String() {" 8", " 7", " 6", " 5", " 4", " 3", " 2", " 1"}

        End Select

    End Function

    ''' <summary>
    ''' A panel is cut into this many equal bands, and SetValues divides the panel height by this
    ''' number to get VerticalScale, so one unit of data moves a point by one band. Any other view
    ''' throws, and ReDraw's handler absorbs the exception.
    ''' </summary>
    Private Function getSteps(ByVal CurrentView As ViewType) As Integer
        ' Get the number of labels on the y-axis.

        Select Case CurrentView
            Case ViewType.AlleleDifference : Return 6
            Case ViewType.CNState : Return 6
            Case ViewType.Log2Ratio : Return 8
            Case ViewType.LOH : Return 3
            Case ViewType.SmoothSignal : Return 6
            Case ViewType.NotSet : Throw New Exception("Viewtype not set")
            Case Else : Throw New Exception("Viewtype not set")
        End Select

    End Function

    ''' <summary>
    ''' Fills in the panel geometry that every plot routine uses. The image takes p1's size, and the
    ''' height left after the annotation reserve is split evenly between the panels. Example: p1 is
    ''' 385 px high, the separate panel is on and unaffected files are present. With no annotation
    ''' that gives three panels of (385 - 40) \ 3 = 115 px; with CCDS it gives (385 - 80) \ 3 = 101
    ''' px.
    ''' </summary>
    Private Sub SetValues(ByRef HeigthImage As Integer, ByRef HeightIndividual As Integer, ByRef WidthImage As Integer, _
                          ByRef WidthIndividual As Integer, ByRef VerticalScale As Single, ByRef HorizontalScale As Single, _
                          ByVal CurrentView As ViewType, ByVal Interval As Integer)
        ' Set the heigh and width of the list of images.
        Dim ImageSections As Integer

        '   Set the number of images displayed.

        If chkSeparatePanel.Checked Then
            ' The separate-panel option adds the "Selected" panel. This count must match the one
            ' SetImageBoxes derives from HasUnaffectes and its ThreePanels argument.
            ImageSections = 2
        Else
            ImageSections = 1
        End If
        If HasUnaffectes Then
            ImageSections = ImageSections + 1
        End If

        'Set the width of the image.

        HeigthImage = p1.Height
        WidthImage = p1.Width


        'individual images.
        Select Case HaveToDraw
            ' The reserve covers the axis row plus any annotation strip: 40 px for none, 60 for
            ' cytobands, and 80 for CCDS, whose two rows sit 40 and 20 px above the bottom.
            Case Annotation.None
                HeightIndividual = (HeigthImage - 40) \ ImageSections
            Case Annotation.CCDS
                HeightIndividual = (HeigthImage - 80) \ ImageSections
            Case Annotation.Cytobands
                HeightIndividual = (HeigthImage - 60) \ ImageSections
        End Select


        'Set minimum height, and ensure we are not too high.
        If HeightIndividual < 40 Then
            ' Panels are never shorter than 40 px, even if the panels then overrun the image.
            HeightIndividual = 40
        ElseIf HeightIndividual * ImageSections > HeigthImage Then
            HeightIndividual = HeightIndividual - 1
        End If


        'Calculate the Y-scale.
        VerticalScale = HeightIndividual / getSteps(CurrentView)
        ' Width and X scale come from the shorter overload, which ReDraw, the annotation routines
        ' and the hover look-ups also call on their own.
        SetValues(WidthIndividual, HorizontalScale, Interval)
    End Sub
    ''' <summary>
    ''' The plot width is p1's width less 50 px: 20 on the left and 30 on the right for the y
    ''' labels. HorizontalScale is pixels per base pair. Example: a p1 634 px wide gives 584 px,
    ''' which over 250,000,000 bp is about 2.336e-6 px per bp.
    ''' </summary>
    Private Sub SetValues(ByRef WidthIndividual As Integer, ByRef HorizontalScale As Single, ByVal interval As Integer)

        WidthIndividual = p1.Width - 50

        'Calculate the X-scale.
        HorizontalScale = WidthIndividual / interval

    End Sub
#End Region

#Region "Draw CN state"

    ''' <summary>
    ''' Plots copy-number states marker by marker, from index StartPointPlace to Endplace of the
    ''' shown chromosome. The passes run in order: every non-overlaid individual in black, then the
    ''' overlaid individual in OverLayColour, then the CNStateMask values when the final OverLay
    ''' slot is set. Later passes paint over earlier ones, which keeps the coloured points on top.
    ''' Each point is a vertical mark 3 pixels tall.
    ''' </summary>
    Private Sub CNState(ByVal StartBp As Integer, ByVal EndBp As Integer)

        GroupBox2.Text = "CN State"
        Dim Individual As Integer
        Dim i As Integer
        Dim CurrentChromosome As Integer = cboChromosome.SelectedIndex + 1
        ' Individual runs over this count and indexes both Status and each marker's per-individual
        ' values.
        Dim NumberOfFiles As Integer = Status.Length
        Dim Endplace As Integer
        Dim g As Graphics
        Dim HeigthImage, HeightIndividual As Integer
        Dim WidthImage, WidthIndividual As Integer
        Dim VerticalScale As Single, HorizontalScale As Single
        Dim Interval As Integer
        Dim PanelOffset As Integer
        Dim PlaceOnImage As Point
        Dim PlaceY As Integer
        Dim ArrayCNState() As Integer
        Dim StartPointPlace As Integer
        Dim State As Integer
        Dim SearchCNV As New BinarySearchByPlace

        ' Integer.MinValue is the unzoomed marker from ReDraw: draw from the first marker and
        ' measure X from position 0. StartBp is reset to 0 because it is also the axis origin
        ' passed to SetImageBoxes and the region label.
        If StartBp = Integer.MinValue Then
            StartPointPlace = 0
            StartBp = 0
        Else
            ' On an exact hit BinarySearch returns the index i, which gives i - 1, one marker
            ' before StartBp. On a miss it returns the complement of the insertion point, which
            ' gives the insertion point itself. Example with markers at 100, 200 and 300 bp:
            ' StartBp 150 returns -2, giving 1; StartBp 200 returns 1, giving 0. The clamps keep
            ' the index inside the array.
            StartPointPlace = Math.Abs(Array.BinarySearch(CNVs(CurrentChromosome), StartBp, SearchCNV)) - 1
            If StartPointPlace < 0 Then
                StartPointPlace = 0
            ElseIf StartPointPlace > CNVs(CurrentChromosome).GetUpperBound(0) Then
                StartPointPlace = CNVs(CurrentChromosome).GetUpperBound(0)
            End If
        End If


        ' Integer.MaxValue is the matching unzoomed end. EndBp is replaced by the last marker's
        ' position, though only the zoomed branch below reads it.
        If EndBp = Integer.MaxValue Then
            Endplace = CNVs(CurrentChromosome).GetUpperBound(0)
            EndBp = CNVs(CurrentChromosome)(Endplace).ChromosomePosition
        Else
            ' On a miss, Abs(result) - 2 is the last marker before EndBp. Example: insertion
            ' point 5 returns -6, giving 4. If EndBp lies before every marker the result is -1
            ' and the drawing loops run zero times; only the upper end is clamped.
            Endplace = Array.BinarySearch(CNVs(CurrentChromosome), EndBp, SearchCNV)
            If Endplace < 0 Then
                Endplace = Math.Abs(Endplace) - 2
            End If
            If Endplace > CNVs(CurrentChromosome).GetUpperBound(0) Then
                Endplace = CNVs(CurrentChromosome).GetUpperBound(0)
            End If
        End If

        ' When unzoomed, the axis runs from 0 to the last marker of the shown chromosome, or of
        ' chromosome 1 when chkFullSpan is checked, so that all chromosomes share one scale. When
        ' zoomed, it spans exactly the selected window.
        If IsZoomed Then
            Interval = EndBp - StartBp
        Else

            If chkFullSpan.Checked = False Then
                Interval = CNVs(CurrentChromosome)(CNVs(CurrentChromosome).GetUpperBound(0)).ChromosomePosition
            Else
                Interval = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
            End If

        End If
        ' The label reads StartBp to StartBp + Interval, so when unzoomed it runs from 0 to the
        ' end of the axis.
        SetRegionLabel(StartBp, Interval)
        SetValues(HeigthImage, HeightIndividual, WidthImage, WidthIndividual, VerticalScale, HorizontalScale, ViewType.CNState, Interval)
        Dim PlaceYAffected As Integer
        Dim PlaceYUnaffected As Integer

        ' These are the Y values of each panel's value-2 midline. The first panel is the affected
        ' one. The unaffected panel is the second, or the third when the separate panel puts
        ' "Selected" in between. Example with HeightIndividual 115: 67 for affected, and 182 or
        ' 297 for unaffected.
        PlaceYAffected = 10 + HeightIndividual \ 2
        If chkSeparatePanel.Checked = False Then
            PlaceYUnaffected = 10 + HeightIndividual \ 2 + HeightIndividual
        Else
            PlaceYUnaffected = 10 + HeightIndividual \ 2 + HeightIndividual + HeightIndividual
        End If


        ' Set bitmap and  graphics
        Databtm = New Bitmap(WidthImage, HeigthImage, Imaging.PixelFormat.Format32bppArgb)
        g = Graphics.FromImage(Databtm)
        g.Clear(Color.White)
        SetImageBoxes(g, WidthIndividual, HeightIndividual, chkSeparatePanel.Checked, Interval, StartBp)

        Dim PenChromosome As Color = Color.Black

        ' One slot per state 0 to 4, holding the last X column drawn at that state. A marker whose
        ' state and column match the previous mark at that state is skipped, so dense markers
        ' don't repaint the same mark.
        ReDim ArrayCNState(4)

        ' Black passes for every individual not chosen as the overlay, filtered by the marker-type
        ' radio buttons: CNV markers only, SNP markers only, or all markers.
        If rdoCNVOnly.Checked Then
            'draw the CNVs.
            For Individual = 0 To NumberOfFiles - 1
                If OverLay(Individual) = False Then
                    If Status(Individual) Then
                        PlaceY = PlaceYAffected
                    Else
                        PlaceY = PlaceYUnaffected
                    End If
                    ' Reset for each individual, so that its first mark is never skipped because
                    ' another individual was drawn in that column.
                    CleanArray(ArrayCNState)
                    For i = StartPointPlace To Endplace

                        If CNVs(CurrentChromosome)(i).IsASNP = False Then

                            ' Y = PlaceY - VerticalScale * (state - 2), so state 2 sits on the
                            ' panel's middle line and each state is one guide-line step. Example
                            ' with HeightIndividual 115 (VerticalScale about 19.17): state 4 lands
                            ' at 67 - 38 = 29 and state 0 at 105, the lines labelled " 4" and "
                            ' 0".
                            State = CType(CNVs(CurrentChromosome)(i), CNV).CNState(Individual)
                            'get the location of the point on the image.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                            'Draw the change point.

                            If ArrayCNState(State) <> PlaceOnImage.X Then
                                ArrayCNState(State) = PlaceOnImage.X

                                ' SetPixel throws for a point off the bitmap; the empty Catch
                                ' drops that point and the loop carries on.
                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, PenChromosome)
                                Catch ex As Exception

                                End Try

                            End If
                        End If
                    Next i

                End If

            Next Individual

        ElseIf rdoSNPsOnly.Checked Then
            'draw the SNPs.
            For Individual = 0 To NumberOfFiles - 1
                If OverLay(Individual) = False Then
                    If Status(Individual) Then
                        PlaceY = PlaceYAffected
                    Else
                        PlaceY = PlaceYUnaffected
                    End If
                    CleanArray(ArrayCNState)
                    For i = StartPointPlace To Endplace

                        If CNVs(CurrentChromosome)(i).IsASNP Then

                            State = CType(CNVs(CurrentChromosome)(i), CNV).CNState(Individual)

                            'get the location of the point on the image.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                            'Draw the change point.

                            If ArrayCNState(State) <> PlaceOnImage.X Then
                                ArrayCNState(State) = PlaceOnImage.X

                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, PenChromosome)
                                Catch ex As Exception

                                End Try

                            End If
                        End If
                    Next i

                End If

            Next Individual
        Else
            ' All markers, SNPs included, are read through the CNV cast.
            For Individual = 0 To NumberOfFiles - 1
                If OverLay(Individual) = False Then
                    If Status(Individual) Then
                        PlaceY = PlaceYAffected
                    Else
                        PlaceY = PlaceYUnaffected
                    End If
                    CleanArray(ArrayCNState)
                    For i = StartPointPlace To Endplace

                        State = CType(CNVs(CurrentChromosome)(i), CNV).CNState(Individual)

                        'get the location of the point on the image.
                        PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))

                        'Draw the change point.
                        If ArrayCNState(State) <> PlaceOnImage.X Then
                            ArrayCNState(State) = PlaceOnImage.X

                            Try
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, PenChromosome)
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, PenChromosome)
                            Catch ex As Exception

                            End Try

                        End If
                    Next i

                End If

            Next Individual

        End If


        'Overlay one prheral for comparison.
        For Individual = 0 To NumberOfFiles - 1
            ' Second pass for the chosen individual, drawn in OverLayColour on its own panel. With
            ' the separate panel on, a black copy also goes into the middle "Selected" panel. That
            ' is one panel down from the affected row, or one panel up from the unaffected row,
            ' which is then the third panel. Example with HeightIndividual 115: 67 + 115 and 297 -
            ' 115 both give the middle midline, 182.
            If OverLay(Individual) Then
                If Status(Individual) Then
                    PlaceY = PlaceYAffected
                    PanelOffset = HeightIndividual
                Else
                    PlaceY = PlaceYUnaffected
                    PanelOffset = 0 - HeightIndividual
                End If
                ' Each overlaid individual starts with an empty dedup array.
                CleanArray(ArrayCNState)
                If rdoCNVOnly.Checked Then
                    If chkSeparatePanel.Checked Then
                        For i = StartPointPlace To Endplace

                            If CNVs(CurrentChromosome)(i).IsASNP = False Then


                                State = CType(CNVs(CurrentChromosome)(i), CNV).CNState(Individual)
                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                                'Draw the change point.

                                If ArrayCNState(State) <> PlaceOnImage.X Then
                                    ArrayCNState(State) = PlaceOnImage.X
                                    Try
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset + 1, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset - 1, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If

                        Next i
                    Else
                        For i = StartPointPlace To Endplace

                            If CNVs(CurrentChromosome)(i).IsASNP = False Then


                                State = CType(CNVs(CurrentChromosome)(i), CNV).CNState(Individual)
                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                                'Draw the change point.

                                If ArrayCNState(State) <> PlaceOnImage.X Then
                                    ArrayCNState(State) = PlaceOnImage.X
                                    Try
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                    Catch ex As Exception

                                    End Try

                                End If
                            End If

                        Next i
                    End If

                ElseIf rdoSNPsOnly.Checked Then
                    If chkSeparatePanel.Checked Then
                        For i = StartPointPlace To Endplace
                            If CNVs(CurrentChromosome)(i).IsASNP Then

                                State = CType(CNVs(CurrentChromosome)(i), CNV).CNState(Individual)
                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                                'Draw the change point.

                                If ArrayCNState(State) <> PlaceOnImage.X Then
                                    ArrayCNState(State) = PlaceOnImage.X
                                    Try
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset + 1, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset - 1, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If

                        Next i
                    Else
                        For i = StartPointPlace To Endplace
                            If CNVs(CurrentChromosome)(i).IsASNP Then

                                State = CType(CNVs(CurrentChromosome)(i), CNV).CNState(Individual)
                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                                'Draw the change point.

                                If ArrayCNState(State) <> PlaceOnImage.X Then
                                    ArrayCNState(State) = PlaceOnImage.X
                                    Try
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If

                        Next i
                    End If
                Else
                    If chkSeparatePanel.Checked Then
                        For i = StartPointPlace To Endplace

                            State = CType(CNVs(CurrentChromosome)(i), CNV).CNState(Individual)
                            'get the location of the point on the image.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                            'Draw the change point.

                            If ArrayCNState(State) <> PlaceOnImage.X Then
                                ArrayCNState(State) = PlaceOnImage.X
                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset + 1, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset - 1, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                Catch ex As Exception

                                End Try
                            End If

                        Next i
                    Else
                        For i = StartPointPlace To Endplace

                            State = CType(CNVs(CurrentChromosome)(i), CNV).CNState(Individual)
                            'get the location of the point on the image.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                            'Draw the change point.

                            If ArrayCNState(State) <> PlaceOnImage.X Then
                                ArrayCNState(State) = PlaceOnImage.X
                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                Catch ex As Exception

                                End Try

                            End If

                        Next i
                    End If

                End If
            End If

        Next Individual


        'Overlay one prheral for comparison.
        If OverLay(OverLay.GetUpperBound(0)) Then
            ' The final OverLay slot draws CNStateMask, one value per marker rather than per
            ' individual. It is drawn in OverLayColour on the affected panel, with a black copy
            ' one panel down when the separate panel is on.
            PlaceY = PlaceYAffected
            PanelOffset = HeightIndividual

            CleanArray(ArrayCNState)

            If rdoCNVOnly.Checked Then

                If chkSeparatePanel.Checked Then
                    For i = StartPointPlace To Endplace

                        If CNVs(CurrentChromosome)(i).IsASNP = False Then


                            ' The mask uses the same state-to-Y rule as the individuals, so it
                            ' shares the CN state axis.
                            State = CType(CNVs(CurrentChromosome)(i), CNV).CNStateMask
                            'get the location of the point on the image.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                            'Draw the change point.

                            If ArrayCNState(State) <> PlaceOnImage.X Then
                                ArrayCNState(State) = PlaceOnImage.X

                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset + 1, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset - 1, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                Catch ex As Exception

                                End Try

                            End If
                        End If

                    Next i
                Else
                    For i = StartPointPlace To Endplace

                        If CNVs(CurrentChromosome)(i).IsASNP = False Then


                            State = CType(CNVs(CurrentChromosome)(i), CNV).CNStateMask
                            'get the location of the point on the image.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                            'Draw the change point.

                            If ArrayCNState(State) <> PlaceOnImage.X Then
                                ArrayCNState(State) = PlaceOnImage.X

                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                Catch ex As Exception

                                End Try

                            End If
                        End If

                    Next i
                End If

            ElseIf rdoSNPsOnly.Checked Then

                If chkSeparatePanel.Checked Then
                    For i = StartPointPlace To Endplace
                        If CNVs(CurrentChromosome)(i).IsASNP Then


                            State = CType(CNVs(CurrentChromosome)(i), CNV).CNStateMask
                            'get the location of the point on the image.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                            'Draw the change point.

                            If ArrayCNState(State) <> PlaceOnImage.X Then
                                ArrayCNState(State) = PlaceOnImage.X

                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset + 1, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset - 1, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                Catch ex As Exception

                                End Try

                            End If
                        End If

                    Next i
                Else
                    For i = StartPointPlace To Endplace
                        If CNVs(CurrentChromosome)(i).IsASNP Then


                            State = CType(CNVs(CurrentChromosome)(i), CNV).CNStateMask
                            'get the location of the point on the image.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                            'Draw the change point.

                            If ArrayCNState(State) <> PlaceOnImage.X Then
                                ArrayCNState(State) = PlaceOnImage.X

                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                Catch ex As Exception

                                End Try

                            End If
                        End If

                    Next i
                End If

            Else

                If chkSeparatePanel.Checked Then

                    For i = StartPointPlace To Endplace


                        State = CType(CNVs(CurrentChromosome)(i), CNV).CNStateMask

                        'get the location of the point on the image.
                        PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                        'Draw the change point.

                        If ArrayCNState(State) <> PlaceOnImage.X Then
                            ArrayCNState(State) = PlaceOnImage.X
                            Try
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset + 1, PenChromosome)
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset - 1, PenChromosome)
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                            Catch ex As Exception

                            End Try
                        End If

                    Next i
                Else
                    For i = StartPointPlace To Endplace


                        State = CType(CNVs(CurrentChromosome)(i), CNV).CNStateMask
                        'get the location of the point on the image.
                        PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - VerticalScale * (State - 2))
                        'Draw the change point.

                        If ArrayCNState(State) <> PlaceOnImage.X Then
                            ArrayCNState(State) = PlaceOnImage.X
                            Try
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                            Catch ex As Exception

                            End Try

                        End If

                    Next i
                End If
            End If

        End If
        'remove left over padding.
        g.FillRectangle(Brushes.White, WidthIndividual + 22, 10, 6, HeigthImage - 40)

        ' Shows this plot and makes it the new GlobalBTM; any selection lines are drawn on a
        ' clone.
        SetBTM(Databtm)

    End Sub

#End Region

#Region "Draw log(2) ratio"

    ''' <summary>
    ''' Plots log2 ratios with the same marker range, axis, panel and overlay handling as CNState,
    ''' but as single pixels. A ratio of 0 sits on each panel's midline and one unit is one
    ''' guide-line band. Example with HeightIndividual 115: VerticalScale is 115 / 8 = 14.375, so a
    ''' ratio of 1 gives 67 - 14 = 53, the line labelled " 1".
    ''' </summary>
    Private Sub Log2Ratio(ByVal StartBp As Integer, ByVal EndBp As Integer)

        GroupBox2.Text = "Log(2) ratio"
        Dim Individual As Integer
        Dim i As Integer
        Dim CurrentChromosome As Integer = cboChromosome.SelectedIndex + 1
        Dim NumberOfFiles As Integer = Status.Length
        Dim Endplace As Integer
        Dim g As Graphics
        Dim HeigthImage, HeightIndividual As Integer
        Dim WidthImage, WidthIndividual As Integer
        Dim VerticalScale As Single, HorizontalScale As Single
        Dim Interval As Integer
        Dim PanelOffset As Integer
        Dim PlaceOnImage As Point
        Dim PlaceY As Integer
        Dim ArrayLog2Ratio() As Integer
        Dim StartPointPlace As Integer
        Dim SearchCNV As New BinarySearchByPlace

        ' Integer.MinValue and Integer.MaxValue are the unzoomed markers from ReDraw, handled as
        ' in CNState.
        If StartBp = Integer.MinValue Then
            StartPointPlace = 0
            StartBp = 0
        Else
            StartPointPlace = Math.Abs(Array.BinarySearch(CNVs(CurrentChromosome), StartBp, SearchCNV)) - 1
            If StartPointPlace < 0 Then
                StartPointPlace = 0
            ElseIf StartPointPlace > CNVs(CurrentChromosome).GetUpperBound(0) Then
                StartPointPlace = CNVs(CurrentChromosome).GetUpperBound(0)
            End If
        End If
        ' EndBp is left as it is here; with the unzoomed value it is never read, because the
        ' unzoomed branch below ignores it.
        If EndBp = Integer.MaxValue Then
            Endplace = CNVs(CurrentChromosome).GetUpperBound(0)
        Else
            Endplace = Array.BinarySearch(CNVs(CurrentChromosome), EndBp, SearchCNV)
            If Endplace < 0 Then
                Endplace = Math.Abs(Endplace) - 2
            End If
            If Endplace > CNVs(CurrentChromosome).GetUpperBound(0) Then
                Endplace = CNVs(CurrentChromosome).GetUpperBound(0)
            End If
        End If

        ' Interval sets both the axis labels and HorizontalScale, so the points and the ticks use
        ' the same window.
        If IsZoomed Then
            Interval = EndBp - StartBp
        Else

            If chkFullSpan.Checked = False Then
                Interval = CNVs(CurrentChromosome)(CNVs(CurrentChromosome).GetUpperBound(0)).ChromosomePosition
            Else
                Interval = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
            End If

        End If
        SetRegionLabel(StartBp, Interval)
        SetValues(HeigthImage, HeightIndividual, WidthImage, WidthIndividual, VerticalScale, HorizontalScale, ViewType.Log2Ratio, Interval)
        Dim PlaceYAffected As Integer
        Dim PlaceYUnaffected As Integer

        PlaceYAffected = 10 + HeightIndividual \ 2
        If chkSeparatePanel.Checked = False Then
            PlaceYUnaffected = 10 + HeightIndividual \ 2 + HeightIndividual
        Else
            PlaceYUnaffected = 10 + HeightIndividual \ 2 + HeightIndividual + HeightIndividual
        End If


        ' Set bitmap and  graphics
        Databtm = New Bitmap(WidthImage, HeigthImage, Imaging.PixelFormat.Format32bppArgb)
        g = Graphics.FromImage(Databtm)
        g.Clear(Color.White)
        SetImageBoxes(g, WidthIndividual, HeightIndividual, chkSeparatePanel.Checked, Interval, StartBp)

        Dim PenChromosome As Color = Color.Black

        ' This dedup array is indexed by pixel row rather than by value. Slot Y holds the last X
        ' drawn in that row, so a point is skipped only when it lands on the pixel drawn just
        ' before it in that row. The array has HeigthImage + 1 slots, one per row.
        ReDim ArrayLog2Ratio(HeigthImage)
        If rdoCNVOnly.Checked Then
            'draw the CNVs.
            For Individual = 0 To NumberOfFiles - 1
                If OverLay(Individual) = False Then
                    CleanArray(ArrayLog2Ratio)
                    If Status(Individual) Then
                        PlaceY = PlaceYAffected
                    Else
                        PlaceY = PlaceYUnaffected
                    End If
                    For i = StartPointPlace To Endplace
                        ' The Try also covers the dedup lookup. A ratio that maps above or below
                        ' the bitmap therefore raises on the array index, and that point is
                        ' dropped together with its pixel.
                        Try
                            If CNVs(CurrentChromosome)(i).IsASNP = False Then

                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).Log2Ratio(Individual)))))

                                'Draw the change point.
                                If ArrayLog2Ratio(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                    ArrayLog2Ratio(PlaceOnImage.Y) = PlaceOnImage.X
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)

                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    Next i

                End If

            Next Individual

        ElseIf rdoSNPsOnly.Checked Then
            'draw the SNPs.
            For Individual = 0 To NumberOfFiles - 1
                If OverLay(Individual) = False Then
                    CleanArray(ArrayLog2Ratio)
                    If Status(Individual) Then
                        PlaceY = PlaceYAffected
                    Else
                        PlaceY = PlaceYUnaffected
                    End If

                    For i = StartPointPlace To Endplace
                        Try
                            'get the location of the point on the image.
                            If CNVs(CurrentChromosome)(i).IsASNP Then

                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).Log2Ratio(Individual)))))
                                'Draw the change point.

                                If ArrayLog2Ratio(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                    ArrayLog2Ratio(PlaceOnImage.Y) = PlaceOnImage.X
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)

                                End If

                            End If
                        Catch ex As Exception

                        End Try

                    Next i

                End If

            Next Individual
        Else
            For Individual = 0 To NumberOfFiles - 1
                If OverLay(Individual) = False Then
                    CleanArray(ArrayLog2Ratio)
                    If Status(Individual) Then
                        PlaceY = PlaceYAffected
                    Else
                        PlaceY = PlaceYUnaffected
                    End If

                    For i = StartPointPlace To Endplace
                        Try

                            'get the location of the point on the image.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).Log2Ratio(Individual)))))
                            'Draw the change point.

                            If ArrayLog2Ratio(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                ArrayLog2Ratio(PlaceOnImage.Y) = PlaceOnImage.X
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)

                            End If

                        Catch ex As Exception

                        End Try
                    Next i

                End If

            Next Individual

        End If

        'Overlay one prheral for comparison.
        For Individual = 0 To NumberOfFiles - 1
            If OverLay(Individual) Then
                CleanArray(ArrayLog2Ratio)
                ' As in CNState, overlay copies go one panel down from the affected row and one
                ' panel up from the unaffected row.
                If Status(Individual) Then
                    PlaceY = PlaceYAffected
                    PanelOffset = HeightIndividual
                Else
                    PlaceY = PlaceYUnaffected
                    PanelOffset = 0 - HeightIndividual
                End If
                If rdoCNVOnly.Checked Then
                    If chkSeparatePanel.Checked Then
                        For i = StartPointPlace To Endplace
                            Try

                                If CNVs(CurrentChromosome)(i).IsASNP = False Then

                                    'get the location of the point on the image.
                                    PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).Log2Ratio(Individual)))))

                                    'Draw the change point.
                                    If ArrayLog2Ratio(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                        ArrayLog2Ratio(PlaceOnImage.Y) = PlaceOnImage.X
                                        ' The coloured pixel goes on the individual's own panel,
                                        ' and the black copy goes PanelOffset away in the
                                        ' "Selected" panel.
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)

                                    End If

                                End If
                            Catch ex As Exception

                            End Try


                        Next i
                    Else
                        For i = StartPointPlace To Endplace
                            Try

                                If CNVs(CurrentChromosome)(i).IsASNP = False Then

                                    'get the location of the point on the image.
                                    PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).Log2Ratio(Individual)))))

                                    'Draw the change point.
                                    If ArrayLog2Ratio(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                        ArrayLog2Ratio(PlaceOnImage.Y) = PlaceOnImage.X
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)

                                    End If

                                End If
                            Catch ex As Exception

                            End Try


                        Next i
                    End If

                ElseIf rdoSNPsOnly.Checked Then
                    If chkSeparatePanel.Checked Then
                        For i = StartPointPlace To Endplace
                            Try

                                If CNVs(CurrentChromosome)(i).IsASNP Then

                                    'get the location of the point on the image.
                                    PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).Log2Ratio(Individual)))))

                                    'Draw the change point.
                                    If ArrayLog2Ratio(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                        ArrayLog2Ratio(PlaceOnImage.Y) = PlaceOnImage.X
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)

                                    End If

                                End If
                            Catch ex As Exception

                            End Try

                        Next i
                    Else
                        For i = StartPointPlace To Endplace
                            Try

                                If CNVs(CurrentChromosome)(i).IsASNP Then

                                    'get the location of the point on the image.
                                    PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).Log2Ratio(Individual)))))

                                    'Draw the change point.
                                    If ArrayLog2Ratio(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                        ArrayLog2Ratio(PlaceOnImage.Y) = PlaceOnImage.X
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)

                                    End If

                                End If
                            Catch ex As Exception

                            End Try

                        Next i
                    End If

                Else
                    If chkSeparatePanel.Checked Then

                        For i = StartPointPlace To Endplace
                            Try

                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).Log2Ratio(Individual)))))

                                'Draw the change point.
                                If ArrayLog2Ratio(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                    ArrayLog2Ratio(PlaceOnImage.Y) = PlaceOnImage.X
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)

                                End If
                            Catch ex As Exception

                            End Try

                        Next i
                    Else
                        For i = StartPointPlace To Endplace
                            Try

                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).Log2Ratio(Individual)))))

                                'Draw the change point.
                                If ArrayLog2Ratio(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                    ArrayLog2Ratio(PlaceOnImage.Y) = PlaceOnImage.X
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)

                                End If
                            Catch ex As Exception

                            End Try

                        Next i
                    End If

                End If
            End If

        Next Individual
        'remove left over padding.
        g.FillRectangle(Brushes.White, WidthIndividual + 22, 10, 6, HeigthImage - 40)


        SetBTM(Databtm)

    End Sub

#End Region

#Region "Draw smooth signal"

    ''' <summary>
    ''' Plots the smoothed signal the same way as Log2Ratio, but shifted by 2 so that a value of 2
    ''' sits on the midline, as for CN state. Example with HeightIndividual 115: a value of 3 gives
    ''' 67 - CInt(19.17) = 48, the line labelled " 3".
    ''' </summary>
    Private Sub SmoothSignal(ByVal StartBp As Integer, ByVal EndBp As Integer)

        GroupBox2.Text = "Smooth signal"
        Dim Individual As Integer
        Dim i As Integer
        Dim CurrentChromosome As Integer = cboChromosome.SelectedIndex + 1
        Dim NumberOfFiles As Integer = Status.Length
        Dim Endplace As Integer
        Dim g As Graphics
        Dim HeigthImage, HeightIndividual As Integer
        Dim WidthImage, WidthIndividual As Integer
        Dim VerticalScale As Single, HorizontalScale As Single
        Dim Interval As Integer
        Dim PanelOffset As Integer
        Dim PlaceOnImage As Point
        Dim PlaceY As Integer
        Dim ArraySmoothSignal() As Integer
        Dim StartPointPlace As Integer
        Dim SearchCNV As New BinarySearchByPlace


        If StartBp = Integer.MinValue Then
            StartPointPlace = 0
            StartBp = 0
        Else
            StartPointPlace = Math.Abs(Array.BinarySearch(CNVs(CurrentChromosome), StartBp, SearchCNV)) - 1
            If StartPointPlace < 0 Then
                StartPointPlace = 0
            ElseIf StartPointPlace > CNVs(CurrentChromosome).GetUpperBound(0) Then
                StartPointPlace = CNVs(CurrentChromosome).GetUpperBound(0)
            End If
        End If
        If EndBp = Integer.MaxValue Then
            Endplace = CNVs(CurrentChromosome).GetUpperBound(0)
        Else
            Endplace = Array.BinarySearch(CNVs(CurrentChromosome), EndBp, SearchCNV)
            If Endplace < 0 Then
                Endplace = Math.Abs(Endplace) - 2
            End If
            If Endplace > CNVs(CurrentChromosome).GetUpperBound(0) Then
                Endplace = CNVs(CurrentChromosome).GetUpperBound(0)
            End If
        End If

        If IsZoomed Then
            Interval = EndBp - StartBp
        Else

            If chkFullSpan.Checked = False Then
                Interval = CNVs(CurrentChromosome)(CNVs(CurrentChromosome).GetUpperBound(0)).ChromosomePosition
            Else
                Interval = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
            End If

        End If
        SetRegionLabel(StartBp, Interval)
        SetValues(HeigthImage, HeightIndividual, WidthImage, WidthIndividual, VerticalScale, HorizontalScale, ViewType.SmoothSignal, Interval)
        Dim PlaceYAffected As Integer
        Dim PlaceYUnaffected As Integer

        ' Midlines are placed as in CNState.
        PlaceYAffected = 10 + HeightIndividual \ 2
        If chkSeparatePanel.Checked = False Then
            PlaceYUnaffected = 10 + HeightIndividual \ 2 + HeightIndividual
        Else
            PlaceYUnaffected = 10 + HeightIndividual \ 2 + HeightIndividual + HeightIndividual
        End If


        ' Set bitmap and  graphics
        Databtm = New Bitmap(WidthImage, HeigthImage, Imaging.PixelFormat.Format32bppArgb)
        g = Graphics.FromImage(Databtm)
        g.Clear(Color.White)
        SetImageBoxes(g, WidthIndividual, HeightIndividual, chkSeparatePanel.Checked, Interval, StartBp)

        Dim PenChromosome As Color = Color.Black

        ' Per-row dedup array, as in Log2Ratio.
        ReDim ArraySmoothSignal(HeigthImage)
        If rdoCNVOnly.Checked Then
            'draw the CNVs.
            For Individual = 0 To NumberOfFiles - 1
                If OverLay(Individual) = False Then
                    CleanArray(ArraySmoothSignal)
                    If Status(Individual) Then
                        PlaceY = PlaceYAffected
                    Else
                        PlaceY = PlaceYUnaffected
                    End If

                    For i = StartPointPlace To Endplace

                        Try

                            If CNVs(CurrentChromosome)(i).IsASNP = False Then

                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).SmoothSignal(Individual) - 2))))

                                'Draw the change point.
                                If ArraySmoothSignal(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                    ArraySmoothSignal(PlaceOnImage.Y) = PlaceOnImage.X
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)

                                End If

                            End If

                        Catch ex As Exception

                        End Try

                    Next i
                End If

            Next Individual

        ElseIf rdoSNPsOnly.Checked Then
            'draw the SNPs.
            For Individual = 0 To NumberOfFiles - 1
                If OverLay(Individual) = False Then
                    CleanArray(ArraySmoothSignal)
                    If Status(Individual) Then
                        PlaceY = PlaceYAffected
                    Else
                        PlaceY = PlaceYUnaffected
                    End If
                    For i = StartPointPlace To Endplace

                        Try
                            'get the location of the point on the image.
                            If CNVs(CurrentChromosome)(i).IsASNP Then
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).SmoothSignal(Individual) - 2))))

                                'Draw the change point.
                                If ArraySmoothSignal(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                    ArraySmoothSignal(PlaceOnImage.Y) = PlaceOnImage.X
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)

                                End If

                            End If

                        Catch ex As Exception

                        End Try

                    Next i
                End If

            Next Individual

        Else
            For Individual = 0 To NumberOfFiles - 1
                If OverLay(Individual) = False Then
                    CleanArray(ArraySmoothSignal)
                    If Status(Individual) Then
                        PlaceY = PlaceYAffected
                    Else
                        PlaceY = PlaceYUnaffected
                    End If
                    For i = StartPointPlace To Endplace
                        Try
                            'get the location of the point on the image.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).SmoothSignal(Individual) - 2))))

                            'Draw the change point.
                            If ArraySmoothSignal(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                ArraySmoothSignal(PlaceOnImage.Y) = PlaceOnImage.X
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)

                            End If
                        Catch ex As Exception

                        End Try

                    Next i
                End If

            Next Individual

        End If
        'Overlay one prheral for comparison.
        For Individual = 0 To NumberOfFiles - 1
            If OverLay(Individual) Then
                CleanArray(ArraySmoothSignal)
                If Status(Individual) Then
                    PlaceY = PlaceYAffected
                    PanelOffset = HeightIndividual
                Else
                    PlaceY = PlaceYUnaffected
                    PanelOffset = 0 - HeightIndividual
                End If
                If rdoCNVOnly.Checked Then
                    If chkSeparatePanel.Checked Then
                        For i = StartPointPlace To Endplace

                            Try
                                If CNVs(CurrentChromosome)(i).IsASNP = False Then

                                    'get the location of the point on the image.
                                    PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).SmoothSignal(Individual) - 2))))

                                    'Draw the change point.
                                    If ArraySmoothSignal(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                        ArraySmoothSignal(PlaceOnImage.Y) = PlaceOnImage.X
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)

                                    End If

                                End If

                            Catch ex As Exception

                            End Try

                        Next i
                    Else
                        For i = StartPointPlace To Endplace

                            Try
                                If CNVs(CurrentChromosome)(i).IsASNP = False Then

                                    'get the location of the point on the image.
                                    PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).SmoothSignal(Individual) - 2))))

                                    'Draw the change point.
                                    If ArraySmoothSignal(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                        ArraySmoothSignal(PlaceOnImage.Y) = PlaceOnImage.X
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)

                                    End If

                                End If

                            Catch ex As Exception

                            End Try

                        Next i
                    End If

                ElseIf rdoSNPsOnly.Checked Then
                    If chkSeparatePanel.Checked Then

                        For i = StartPointPlace To Endplace
                            Try
                                If CNVs(CurrentChromosome)(i).IsASNP Then

                                    'get the location of the point on the image.
                                    PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).SmoothSignal(Individual) - 2))))

                                    'Draw the change point.
                                    If ArraySmoothSignal(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                        ArraySmoothSignal(PlaceOnImage.Y) = PlaceOnImage.X
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)

                                    End If

                                End If

                            Catch ex As Exception

                            End Try

                        Next i
                    Else
                        For i = StartPointPlace To Endplace
                            Try
                                If CNVs(CurrentChromosome)(i).IsASNP Then

                                    'get the location of the point on the image.
                                    PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).SmoothSignal(Individual) - 2))))

                                    'Draw the change point.
                                    If ArraySmoothSignal(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                        ArraySmoothSignal(PlaceOnImage.Y) = PlaceOnImage.X
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)

                                    End If

                                End If

                            Catch ex As Exception

                            End Try

                        Next i
                    End If

                Else
                    If chkSeparatePanel.Checked Then
                        For i = StartPointPlace To Endplace
                            Try

                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).SmoothSignal(Individual) - 2))))

                                'Draw the change point.
                                If ArraySmoothSignal(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                    ArraySmoothSignal(PlaceOnImage.Y) = PlaceOnImage.X
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)

                                End If
                            Catch ex As Exception

                            End Try


                        Next i
                    Else
                        For i = StartPointPlace To Endplace
                            Try

                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * ((CType(CNVs(CurrentChromosome)(i), CNV).SmoothSignal(Individual) - 2))))

                                'Draw the change point.
                                If ArraySmoothSignal(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                    ArraySmoothSignal(PlaceOnImage.Y) = PlaceOnImage.X
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)

                                End If
                            Catch ex As Exception

                            End Try

                        Next i
                    End If

                End If
            End If

        Next Individual
        'remove left over padding.
        g.FillRectangle(Brushes.White, WidthIndividual + 22, 10, 6, HeigthImage - 40)


        SetBTM(Databtm)

    End Sub

#End Region

#Region "Draw LOH"

    ''' <summary>
    ''' Plots loss-of-heterozygosity calls for SNP markers only, as two horizontal tracks per panel.
    ''' A value of 0 lands on the line labelled N and a value of 1 on the line labelled Y; any other
    ''' value matches neither track and is not drawn. The overlay and mask passes follow CNState's
    ''' order and offsets, drawing LOH and LOHMask values.
    ''' </summary>
    Private Sub LOH(ByVal StartBp As Integer, ByVal EndBp As Integer)

        GroupBox2.Text = "LOH"
        Dim Individual As Integer
        Dim i As Integer
        Dim CurrentChromosome As Integer = cboChromosome.SelectedIndex + 1
        Dim NumberOfFiles As Integer = Status.Length
        Dim Endplace As Integer
        Dim g As Graphics
        Dim HeigthImage, HeightIndividual As Integer
        Dim WidthImage, WidthIndividual As Integer
        Dim VerticalScale As Single, HorizontalScale As Single
        Dim Interval As Integer
        Dim UpLine, PlaceOnImage, DownLine As Point
        Dim PanelOffset As Integer
        Dim PlaceY As Integer
        Dim StartPointPlace As Integer
        Dim SearchCNV As New BinarySearchByPlace


        If StartBp = Integer.MinValue Then
            StartPointPlace = 0
            StartBp = 0
        Else
            StartPointPlace = Math.Abs(Array.BinarySearch(CNVs(CurrentChromosome), StartBp, SearchCNV)) - 1
            If StartPointPlace < 0 Then
                StartPointPlace = 0
            ElseIf StartPointPlace > CNVs(CurrentChromosome).GetUpperBound(0) Then
                StartPointPlace = CNVs(CurrentChromosome).GetUpperBound(0)
            End If
        End If
        If EndBp = Integer.MaxValue Then
            Endplace = CNVs(CurrentChromosome).GetUpperBound(0)
        Else
            Endplace = Array.BinarySearch(CNVs(CurrentChromosome), EndBp, SearchCNV)
            If Endplace < 0 Then
                Endplace = Math.Abs(Endplace) - 2
            End If
            If Endplace > CNVs(CurrentChromosome).GetUpperBound(0) Then
                Endplace = CNVs(CurrentChromosome).GetUpperBound(0)
            End If
        End If

        If IsZoomed Then
            Interval = EndBp - StartBp
        Else

            If chkFullSpan.Checked = False Then
                Interval = CNVs(CurrentChromosome)(CNVs(CurrentChromosome).GetUpperBound(0)).ChromosomePosition
            Else
                Interval = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
            End If

        End If
        SetRegionLabel(StartBp, Interval)
        SetValues(HeigthImage, HeightIndividual, WidthImage, WidthIndividual, VerticalScale, HorizontalScale, ViewType.LOH, Interval)
        Dim PlaceYAffected As Integer
        Dim PlaceYUnaffected As Integer

        ' The baseline sits two thirds of the way down the panel, on the N guide line, and a value
        ' of 1 lifts a point one third of the panel, to the Y line. Example with HeightIndividual
        ' 115: 10 + 230 \ 3 = 86, and 86 - 38 = 48, which are the two guide lines SetImageBoxes
        ' draws.
        PlaceYAffected = 10 + HeightIndividual * 2 \ 3
        If chkSeparatePanel.Checked = False Then
            PlaceYUnaffected = 10 + HeightIndividual * 2 \ 3 + HeightIndividual
        Else
            PlaceYUnaffected = 10 + HeightIndividual * 2 \ 3 + HeightIndividual + HeightIndividual
        End If


        ' Set bitmap and  graphics
        Databtm = New Bitmap(WidthImage, HeigthImage, Imaging.PixelFormat.Format32bppArgb)
        g = Graphics.FromImage(Databtm)
        g.Clear(Color.White)
        SetImageBoxes(g, WidthIndividual, HeightIndividual, chkSeparatePanel.Checked, Interval, StartBp)

        Dim PenChromosome As Color = Color.Black

        For Individual = 0 To NumberOfFiles - 1
            If OverLay(Individual) = False Then
                If Status(Individual) Then
                    PlaceY = PlaceYAffected
                Else
                    PlaceY = PlaceYUnaffected
                End If
                ' UpLine tracks the value-0 row at PlaceY and DownLine the value-1 row. Each keeps
                ' the last X drawn on its row, so repeated columns are skipped; X starts at 0 for
                ' each individual.
                UpLine = New Point(0, PlaceY)
                DownLine = New Point(0, PlaceY - CInt(VerticalScale * (1)))
                For i = StartPointPlace To Endplace

                    If CNVs(CurrentChromosome)(i).IsASNP Then
                        Try

                            'get the location of the point on the image.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * (CType(CNVs(CurrentChromosome)(i), SNP).LOH(Individual))))

                            'Draw the change point.
                            If PlaceOnImage.Y = UpLine.Y Then

                                If PlaceOnImage.X <> UpLine.X Then
                                    UpLine.X = PlaceOnImage.X
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, PenChromosome)
                                End If

                            ElseIf PlaceOnImage.Y = DownLine.Y Then
                                If PlaceOnImage.X <> DownLine.X Then
                                    DownLine.X = PlaceOnImage.X
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, PenChromosome)
                                End If

                            End If
                        Catch ex As Exception

                        End Try

                    End If

                Next i
            End If

        Next Individual


        'Overlay one prheral for comparison.
        For Individual = 0 To NumberOfFiles - 1
            If OverLay(Individual) Then
                ' As in CNState, the black copy goes one panel down from the affected row and one
                ' panel up from the unaffected row.
                If Status(Individual) Then
                    PlaceY = PlaceYAffected
                    PanelOffset = HeightIndividual
                Else
                    PlaceY = PlaceYUnaffected
                    PanelOffset = 0 - HeightIndividual
                End If

                UpLine = New Point(0, PlaceY)
                DownLine = New Point(0, PlaceY - CInt(VerticalScale * (1)))

                If chkSeparatePanel.Checked Then
                    For i = StartPointPlace To Endplace

                        If CNVs(CurrentChromosome)(i).IsASNP Then
                            Try

                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * (CType(CNVs(CurrentChromosome)(i), SNP).LOH(Individual))))

                                'Draw the change point.
                                If PlaceOnImage.Y = UpLine.Y Then

                                    If PlaceOnImage.X <> UpLine.X Then
                                        UpLine.X = PlaceOnImage.X
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1 + PanelOffset, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1 + PanelOffset, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                    End If

                                ElseIf PlaceOnImage.Y = DownLine.Y Then
                                    If PlaceOnImage.X <> DownLine.X Then
                                        DownLine.X = PlaceOnImage.X
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1 + PanelOffset, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1 + PanelOffset, PenChromosome)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                    End If

                                End If
                            Catch ex As Exception

                            End Try

                        End If

                    Next i
                Else
                    For i = StartPointPlace To Endplace
                        Try


                            If CNVs(CurrentChromosome)(i).IsASNP Then

                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * (CType(CNVs(CurrentChromosome)(i), SNP).LOH(Individual))))

                                'Draw the change point.
                                If PlaceOnImage.Y = UpLine.Y Then

                                    If PlaceOnImage.X <> UpLine.X Then
                                        UpLine.X = PlaceOnImage.X
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                    End If

                                ElseIf PlaceOnImage.Y = DownLine.Y Then
                                    If PlaceOnImage.X <> DownLine.X Then
                                        DownLine.X = PlaceOnImage.X
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                        Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)
                                    End If

                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    Next i
                End If

            End If

        Next Individual
        ' Mask pass: LOHMask for each SNP, drawn on the affected panel's two rows.
        If OverLay(OverLay.GetUpperBound(0)) Then
            PlaceY = PlaceYAffected
            PanelOffset = HeightIndividual
            UpLine = New Point(0, PlaceY)
            DownLine = New Point(0, PlaceY - CInt(VerticalScale * (1)))

            If chkSeparatePanel.Checked Then
                For i = StartPointPlace To Endplace

                    ' Here Y is computed in Single arithmetic and rounded when it is stored in the
                    ' Point, instead of rounding the offset with CInt first. Only a result equal
                    ' to one of the two row Ys is drawn.
                    If CNVs(CurrentChromosome)(i).IsASNP Then
                        'get the location of the point on the image.
                        PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - (VerticalScale * (CType(CNVs(CurrentChromosome)(i), SNP).LOHMask)))

                        'Draw the change point.
                        If PlaceOnImage.Y = UpLine.Y Then

                            If PlaceOnImage.X <> UpLine.X Then
                                UpLine.X = PlaceOnImage.X

                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1 + PanelOffset, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1 + PanelOffset, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)

                                Catch ex As Exception

                                End Try

                            End If

                        ElseIf PlaceOnImage.Y = DownLine.Y Then
                            If PlaceOnImage.X <> DownLine.X Then
                                DownLine.X = PlaceOnImage.X

                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1 + PanelOffset, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1 + PanelOffset, PenChromosome)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)

                                Catch ex As Exception

                                End Try
                            End If

                        End If

                    End If

                Next i
            Else
                For i = StartPointPlace To Endplace

                    If CNVs(CurrentChromosome)(i).IsASNP Then
                        'get the location of the point on the image.
                        PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - (VerticalScale * (CType(CNVs(CurrentChromosome)(i), SNP).LOHMask)))

                        'Draw the change point.
                        If PlaceOnImage.Y = UpLine.Y Then

                            If PlaceOnImage.X <> UpLine.X Then
                                UpLine.X = PlaceOnImage.X

                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)

                                Catch ex As Exception

                                End Try

                            End If

                        ElseIf PlaceOnImage.Y = DownLine.Y Then
                            If PlaceOnImage.X <> DownLine.X Then
                                DownLine.X = PlaceOnImage.X
                                Try
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + 1, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y - 1, OverLayColour)

                                Catch ex As Exception

                                End Try
                            End If

                        End If

                    End If

                Next i
            End If


        End If
        'remove left over padding.
        g.FillRectangle(Brushes.White, WidthIndividual + 22, 10, 6, HeigthImage - 40)


        SetBTM(Databtm)

    End Sub

#End Region

#Region "Draw allele difference"

    ''' <summary>
    ''' Plots allele differences for SNP markers only, as single pixels. A difference of 0 sits on
    ''' each panel's midline, and one unit is one guide-line band (six bands labelled 2 to -2).
    ''' Example with HeightIndividual 115: a difference of 1 gives 67 - CInt(19.17) = 48, the line
    ''' labelled " 1".
    ''' </summary>
    Private Sub AlleleDifference(ByVal StartBp As Integer, ByVal EndBp As Integer)

        GroupBox2.Text = "Allele difference"
        Dim Individual As Integer
        Dim i As Integer
        Dim CurrentChromosome As Integer = cboChromosome.SelectedIndex + 1
        Dim NumberOfFiles As Integer = Status.Length
        Dim Endplace As Integer
        Dim g As Graphics
        Dim HeigthImage, HeightIndividual As Integer
        Dim WidthImage, WidthIndividual As Integer
        Dim VerticalScale As Single, HorizontalScale As Single
        Dim Interval As Integer
        Dim PlaceY As Integer
        Dim ArrayOfPixels() As Integer
        Dim PlaceOnImage As Point
        Dim PanelOffset As Integer
        Dim StartPointPlace As Integer
        Dim SearchCNV As New BinarySearchByPlace


        If StartBp = Integer.MinValue Then
            StartPointPlace = 0
            StartBp = 0
        Else
            StartPointPlace = Math.Abs(Array.BinarySearch(CNVs(CurrentChromosome), StartBp, SearchCNV)) - 1
            If StartPointPlace < 0 Then
                StartPointPlace = 0
            ElseIf StartPointPlace > CNVs(CurrentChromosome).GetUpperBound(0) Then
                StartPointPlace = CNVs(CurrentChromosome).GetUpperBound(0)
            End If
        End If
        If EndBp = Integer.MaxValue Then
            Endplace = CNVs(CurrentChromosome).GetUpperBound(0)
        Else
            Endplace = Array.BinarySearch(CNVs(CurrentChromosome), EndBp, SearchCNV)
            If Endplace < 0 Then
                Endplace = Math.Abs(Endplace) - 2
            End If
            If Endplace > CNVs(CurrentChromosome).GetUpperBound(0) Then
                Endplace = CNVs(CurrentChromosome).GetUpperBound(0)
            End If
        End If

        If IsZoomed Then
            Interval = EndBp - StartBp
        Else

            If chkFullSpan.Checked = False Then
                Interval = CNVs(CurrentChromosome)(CNVs(CurrentChromosome).GetUpperBound(0)).ChromosomePosition
            Else
                Interval = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
            End If

        End If
        SetRegionLabel(StartBp, Interval)
        SetValues(HeigthImage, HeightIndividual, WidthImage, WidthIndividual, VerticalScale, HorizontalScale, ViewType.AlleleDifference, Interval)

        Dim PlaceYAffected As Integer
        Dim PlaceYUnaffected As Integer

        ' Midlines are placed as in CNState.
        PlaceYAffected = 10 + HeightIndividual \ 2
        If chkSeparatePanel.Checked = False Then
            PlaceYUnaffected = 10 + HeightIndividual \ 2 + HeightIndividual
        Else
            PlaceYUnaffected = 10 + HeightIndividual \ 2 + HeightIndividual + HeightIndividual
        End If


        ' Set bitmap and  graphics
        Databtm = New Bitmap(WidthImage, HeigthImage, Imaging.PixelFormat.Format32bppArgb)
        g = Graphics.FromImage(Databtm)
        g.Clear(Color.White)
        SetImageBoxes(g, WidthIndividual, HeightIndividual, chkSeparatePanel.Checked, Interval, StartBp)


        ' Per-row dedup array, as in Log2Ratio: slot Y holds the last X drawn in row Y.
        ReDim ArrayOfPixels(HeigthImage)
        Dim PenChromosome As Color = Color.Black

        For Individual = 0 To NumberOfFiles - 1
            If OverLay(Individual) = False Then
                CleanArray(ArrayOfPixels)
                If Status(Individual) Then
                    PlaceY = PlaceYAffected

                Else
                    PlaceY = PlaceYUnaffected
                End If
                For i = StartPointPlace To Endplace

                    If CNVs(CurrentChromosome)(i).IsASNP Then
                        'get the location of the point on the image.
                        Try
                            ' The Try also covers the dedup index, so differences that map off the
                            ' bitmap are dropped.
                            PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * (CType(CNVs(CurrentChromosome)(i), SNP).AlleleDifference(Individual))))

                            'Draw the change point.
                            If ArrayOfPixels(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                ArrayOfPixels(PlaceOnImage.Y) = PlaceOnImage.X
                                Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, PenChromosome)

                            End If
                        Catch ex As Exception

                        End Try

                    End If

                Next i
            End If

        Next Individual

        'Overlay one prheral for comparison.
        For Individual = 0 To NumberOfFiles - 1
            ' PanelOffset sends the black copy one panel down for affected and one panel up for
            ' unaffected, into the "Selected" panel.
            If OverLay(Individual) Then
                CleanArray(ArrayOfPixels)
                If Status(Individual) Then
                    PlaceY = PlaceYAffected
                    PanelOffset = HeightIndividual
                Else
                    PlaceY = PlaceYUnaffected
                    PanelOffset = 0 - HeightIndividual
                End If
                If chkSeparatePanel.Checked Then
                    For i = StartPointPlace To Endplace
                        If CNVs(CurrentChromosome)(i).IsASNP Then
                            Try
                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * (CType(CNVs(CurrentChromosome)(i), SNP).AlleleDifference(Individual))))

                                'Draw the change point.
                                If ArrayOfPixels(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                    ArrayOfPixels(PlaceOnImage.Y) = PlaceOnImage.X

                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)
                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y + PanelOffset, PenChromosome)

                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    Next i
                Else
                    For i = StartPointPlace To Endplace
                        If CNVs(CurrentChromosome)(i).IsASNP Then
                            Try
                                'get the location of the point on the image.
                                PlaceOnImage = New Point((20 + HorizontalScale * (CNVs(CurrentChromosome)(i).ChromosomePosition - StartBp)), PlaceY - CInt(VerticalScale * (CType(CNVs(CurrentChromosome)(i), SNP).AlleleDifference(Individual))))

                                'Draw the change point.
                                If ArrayOfPixels(PlaceOnImage.Y) <> PlaceOnImage.X Then

                                    ArrayOfPixels(PlaceOnImage.Y) = PlaceOnImage.X

                                    Databtm.SetPixel(PlaceOnImage.X, PlaceOnImage.Y, OverLayColour)

                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    Next i
                End If

            End If

        Next Individual
        'remove left over padding.
        g.FillRectangle(Brushes.White, WidthIndividual + 22, 10, 6, HeigthImage - 40)


        SetBTM(Databtm)

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Zeroes the array in place. Arrays are reference types, so the caller's own array changes
    ''' even though it is passed ByVal. The return value is that same array and can be ignored, as
    ''' every caller does.
    ''' </summary>
    Private Function CleanArray(ByVal ThisArray() As Integer) As Integer()
        'Sets all elements in an array of integers to zero
        Dim index As Integer

        For index = 0 To ThisArray.GetUpperBound(0)
            ThisArray(index) = 0
        Next index

        CleanArray = ThisArray
    End Function

#Region "Combo box functions"

    ''' <summary>
    ''' A new chromosome has a different axis, so the old pixel selection, zoom and export state no
    ''' longer apply and are cleared before the redraw.
    ''' </summary>
    Private Sub cboChromosome_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChromosome.SelectedIndexChanged

        ' redraw image and turn off cursor movement
        MouseIsDown = False
        MouseDownHere = -1
        MouseUpHere = -1
        gpExportOptions.Enabled = False
        IsZoomed = False
        btnZoom.Text = "Zoom in"
        btnLeft.Enabled = False
        btnRight.Enabled = False
        btnZoom.Enabled = False
        ReDraw()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the button losing its check and for the one gaining it. Acting
    ''' only on the checked sender redraws once per change.
    ''' </summary>
    Private Sub rdoOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoSNPsOnly.CheckedChanged, rdoCNVOnly.CheckedChanged, rdoCNVsAndSNPs.CheckedChanged

        If CType(sender, RadioButton).Checked Then
            ReDraw()
            ' LOH and allele difference are read only from SNP markers, so their export boxes are
            ' turned off in CNV-only mode. FieldsToWrite and SomethingToWrite also ignore them in
            ' that mode.
            If rdoCNVOnly.Checked Then
                chkAlleleDifference.Enabled = False
                chkLOH.Enabled = False
            Else
                chkAlleleDifference.Enabled = True
                chkLOH.Enabled = True
            End If
        End If
    End Sub

#End Region

#Region "Form resize"

    ''' <summary>
    ''' Resizing changes p1's size and so every scale. Instead of redrawing on each resize event,
    ''' the handler arms tRedraw.
    ''' </summary>
    Private Sub CNVViewerWindow_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If AsLoaded = False Then
            Exit Sub
        End If
        ' If the form is resized, set a flag to redraw the image after a short delay
        tRedraw.Interval = 100
        tRedraw.Enabled = True
        AboutToDraw = True

    End Sub
#End Region

#Region "Redraw functions"

    ''' <summary>
    ''' Central redraw entry. It calls the plot routine for ThisView, then draws the annotation
    ''' strip onto that routine's bitmap, and records the base-pair window drawn for the hover
    ''' look-ups. When unzoomed it passes Integer.MinValue and Integer.MaxValue for the whole
    ''' chromosome; when zoomed it first turns the selection pixels into base pairs. Any exception
    ''' is swallowed, so a failed draw leaves the image last passed to SetBTM on show.
    ''' </summary>
    Private Sub ReDraw()

        If AsLoaded = False Then
            Exit Sub
        End If

        ' Nothing is drawn while the window is minimized; restoring it raises Resize, which arms
        ' the redraw timer.
        If WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If

        Dim ScaleFrom, ScaleTo As Integer
        Dim HorizontalScale As Single
        Dim WidthIndividual As Integer

        Try
            ' The title shows progress during the draw and is reset in Finally. DoEvents lets the
            ' new title paint before the long draw blocks the UI thread.
            Me.Text = "CNVviewer: Drawing chromosome " & cboChromosome.Text

            Application.DoEvents()

            If IsZoomed = False Then


                Select Case ThisView

                    Case ViewType.CNState
                        CNState(Integer.MinValue, Integer.MaxValue)

                    Case ViewType.Log2Ratio
                        Log2Ratio(Integer.MinValue, Integer.MaxValue)

                    Case ViewType.LOH
                        LOH(Integer.MinValue, Integer.MaxValue)

                    Case ViewType.SmoothSignal
                        SmoothSignal(Integer.MinValue, Integer.MaxValue)

                    Case ViewType.AlleleDifference
                        AlleleDifference(Integer.MinValue, Integer.MaxValue)

                End Select

                ' Annotations are drawn after the data because they draw onto the Databtm the plot
                ' routine has just created. Passing -1 for both ends asks for the whole range.
                Select Case HaveToDraw
                    Case Annotation.CCDS
                        DrawCCDSImage(cboChromosome.SelectedIndex + 1, -1, -1)
                    Case Annotation.Cytobands
                        DrawCytobandsImage(cboChromosome.SelectedIndex + 1, -1, -1)
                End Select
                ' Records the drawn window for FindCCDSTitle and FindCytobandTitle: a start of 0
                ' and a length equal to the end of the axis.
                CurentStartPointBPs = 0
                If chkFullSpan.Checked = False Then
                    CurrentEndPointBPs = CNVs(cboChromosome.SelectedIndex + 1)(CNVs(cboChromosome.SelectedIndex + 1).GetUpperBound(0)).ChromosomePosition
                Else
                    CurrentEndPointBPs = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
                End If
                CurrentFragmentLengthBP = CurrentEndPointBPs

            Else
                ' When zoomed, the axis length is first set to the full span, the same one the
                ' unzoomed plot used.
                If chkFullSpan.Checked = False Then
                    ScaleTo = CNVs(cboChromosome.SelectedIndex + 1)(CNVs(cboChromosome.SelectedIndex + 1).GetUpperBound(0)).ChromosomePosition
                Else
                    ScaleTo = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
                End If
                ' This gives the unzoomed pixels per bp, the scale on which the selection pixels
                ' were picked. Panning moves pixels on that same scale, so every zoomed view is a
                ' slice of the unzoomed axis. Example: 584 px over 250,000,000 bp with a selection
                ' from 312 to 458 gives about 125,000,000 to 187,500,000 bp.
                SetValues(WidthIndividual, HorizontalScale, ScaleTo)

                ' The drag can go either way, so the smaller pixel becomes the start.
                If MouseDownHere > MouseUpHere Then
                    ScaleFrom = (MouseUpHere - 20) / HorizontalScale
                    ScaleTo = (MouseDownHere - 20) / HorizontalScale
                Else
                    ' A click without a drag would give an empty window, so the selection is
                    ' widened to one pixel by moving its start left, or set to 20 to 21 at the
                    ' plot's left edge.
                    If MouseDownHere = MouseUpHere Then
                        If MouseUpHere <= 20 Then
                            MouseDownHere = 20
                            MouseUpHere = 21
                        Else
                            MouseDownHere = MouseDownHere - 1
                        End If

                    End If
                    ScaleFrom = (MouseDownHere - 20) / HorizontalScale
                    ScaleTo = (MouseUpHere - 20) / HorizontalScale
                End If

                ' These are the values the hover look-ups read to turn cursor columns back into
                ' positions.
                CurentStartPointBPs = ScaleFrom
                CurrentEndPointBPs = ScaleTo
                CurrentFragmentLengthBP = ScaleTo - ScaleFrom

                Select Case ThisView
                    Case ViewType.CNState
                        CNState(ScaleFrom, ScaleTo)

                    Case ViewType.Log2Ratio
                        Log2Ratio(ScaleFrom, ScaleTo)

                    Case ViewType.LOH
                        LOH(ScaleFrom, ScaleTo)

                    Case ViewType.SmoothSignal
                        SmoothSignal(ScaleFrom, ScaleTo)

                    Case ViewType.AlleleDifference
                        AlleleDifference(ScaleFrom, ScaleTo)

                End Select

                Select Case HaveToDraw
                    Case Annotation.CCDS
                        DrawCCDSImage(cboChromosome.SelectedIndex + 1, ScaleFrom, ScaleTo)
                    Case Annotation.Cytobands
                        DrawCytobandsImage(cboChromosome.SelectedIndex + 1, ScaleFrom, ScaleTo)
                End Select

            End If
        Catch ex As Exception
            'Nothing

        Finally
            ' Restores the title whether or not drawing failed.
            Me.Text = "CNVviewer: Chromosome " & cboChromosome.Text
        End Try
    End Sub

    ''' <summary>
    ''' Fires every tRedraw.Interval while enabled. A tick that finds AboutToDraw set only clears it
    ''' and waits. The next tick with no resize in between turns the timer off, drops any zoom and
    ''' redraws, so drawing happens once, one to two intervals after resizing stops.
    ''' </summary>
    Private Sub tRedraw_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tRedraw.Tick
        ' Selection pixels refer to the old width, so they are cleared on every tick.
        MouseDownHere = -1
        MouseUpHere = -1
        If AboutToDraw = True Then
            AboutToDraw = False
        Else

            tRedraw.Enabled = False
            AboutToDraw = False
            IsZoomed = False
            btnZoom.Text = "Zoom in"
            btnLeft.Enabled = False
            btnRight.Enabled = False

            ReDraw()
        End If
    End Sub

#End Region

#Region " Top part of the graphics"

    ''' <summary>
    ''' Maps the combo text to a view; the texts must match the items the constructor added exactly.
    ''' toggleState is set to False so that the next toggle shows the secondary view.
    ''' </summary>
    Private Sub cboPrimaryView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPrimaryView.SelectedIndexChanged

        Select Case cboPrimaryView.Text

            Case "CN state"
                ThisView = ViewType.CNState

            Case "Log(2) ratio"
                ThisView = ViewType.Log2Ratio

            Case "Smooth signal"
                ThisView = ViewType.SmoothSignal

            Case "LOH"
                ThisView = ViewType.LOH

            Case "Allele diference"
                ThisView = ViewType.AlleleDifference

        End Select

        ' Toggling between two identical views would change nothing, so the button is disabled
        ' while both combos show the same item.
        If cboPrimaryView.SelectedIndex = cboSecondaryView.SelectedIndex Then
            btnToggle.Enabled = False
        Else
            btnToggle.Enabled = True
        End If
        toggleState = False
        ReDraw()

    End Sub

    ''' <summary>
    ''' Mirror of the primary handler. Selecting here shows the secondary view and sets toggleState
    ''' so that the next toggle returns to the primary view.
    ''' </summary>
    Private Sub cboSecondaryView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSecondaryView.SelectedIndexChanged
        Select Case cboSecondaryView.Text

            Case "CN state"
                ThisView = ViewType.CNState

            Case "Log(2) ratio"
                ThisView = ViewType.Log2Ratio

            Case "Smooth signal"
                ThisView = ViewType.SmoothSignal

            Case "LOH"
                ThisView = ViewType.LOH

            Case "Allele diference"
                ThisView = ViewType.AlleleDifference

        End Select

        If cboPrimaryView.SelectedIndex = cboSecondaryView.SelectedIndex Then
            btnToggle.Enabled = False
        Else
            btnToggle.Enabled = True
        End If
        toggleState = True

        ReDraw()
    End Sub

#End Region

#Region "Buttons"

    ''' <summary>
    ''' Switches ThisView to the primary combo's view when toggleState is True, otherwise to the
    ''' secondary's. It then flips toggleState so that successive clicks alternate.
    ''' </summary>
    Private Sub btnToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToggle.Click

        If toggleState Then
            Select Case cboPrimaryView.Text

                Case "CN state"
                    ThisView = ViewType.CNState

                Case "Log(2) ratio"
                    ThisView = ViewType.Log2Ratio

                Case "Smooth signal"
                    ThisView = ViewType.SmoothSignal

                Case "LOH"
                    ThisView = ViewType.LOH

                Case "Allele diference"
                    ThisView = ViewType.AlleleDifference
            End Select

        Else
            Select Case cboSecondaryView.Text

                Case "CN state"
                    ThisView = ViewType.CNState

                Case "Log(2) ratio"
                    ThisView = ViewType.Log2Ratio

                Case "Smooth signal"
                    ThisView = ViewType.SmoothSignal

                Case "LOH"
                    ThisView = ViewType.LOH

                Case "Allele diference"
                    ThisView = ViewType.AlleleDifference
            End Select

        End If
        toggleState = Not toggleState
        ReDraw()
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        ' Quit the application.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Maps the combo index to the overlay colour; any index outside 0 to 5 falls back to black. A
    ''' redraw happens only when the colour actually changes.
    ''' </summary>
    Private Sub cboColour_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboColour.SelectedIndexChanged
        Dim OldColour As Color = OverLayColour

        Select Case cboColour.SelectedIndex
            Case 0
                OverLayColour = Color.Black
            Case 1
                OverLayColour = Color.Blue
            Case 2
                OverLayColour = Color.Gray
            Case 3
                OverLayColour = Color.Green
            Case 4
                OverLayColour = Color.Red
            Case 5
                OverLayColour = Color.White
            Case Else
                OverLayColour = Color.Black
        End Select
        If OldColour <> OverLayColour Then
            ReDraw()
        End If
    End Sub

    ''' <summary>
    ''' Turning the separate "Selected" panel on or off changes the panel count and layout, so
    ''' everything is redrawn.
    ''' </summary>
    Private Sub chkDataOverLay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSeparatePanel.CheckedChanged
        ReDraw()
    End Sub

    ''' <summary>
    ''' Exactly one OverLay slot is set: the one at the selected combo index, which the plot loops
    ''' and mask passes read.
    ''' </summary>
    Private Sub cboFiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFiles.SelectedIndexChanged
        Dim index As Integer

        For index = 0 To OverLay.GetUpperBound(0)
            OverLay(index) = False
        Next index
        OverLay(cboFiles.SelectedIndex) = True
        ReDraw()

    End Sub

#End Region

#Region "Mouse functions on the image"

    ''' <summary>
    ''' Shows a finished plot and always records it as GlobalBTM. Without a selection it shows the
    ''' bitmap itself and disables export. With a selection it shows a clone carrying the red
    ''' selection lines, which keeps GlobalBTM free of them, and enables export. Zoomed views get no
    ''' lines, since the window on show already is the selection.
    ''' </summary>
    Private Sub SetBTM(ByVal btm As Bitmap)
        Dim Tempbtm As Bitmap
        GlobalBTM = btm
        If MouseDownHere = -1 Then
            p1.Image = btm
            gpExportOptions.Enabled = False
        Else
            Tempbtm = GlobalBTM.Clone
            gMouseDown = Graphics.FromImage(Tempbtm)
            If IsZoomed = False Then


                ' The lines stop above the annotation strip, and how far above depends on which
                ' strip is drawn.
                If HaveToDraw = Annotation.None Then
                    gMouseDown.DrawLine(Pens.Red, MouseDownHere, 10, MouseDownHere, GlobalBTM.Height - 32)
                    gMouseDown.DrawLine(Pens.Red, MouseUpHere, 10, MouseUpHere, GlobalBTM.Height - 32)
                ElseIf HaveToDraw = Annotation.CCDS Then
                    gMouseDown.DrawLine(Pens.Red, MouseDownHere, 10, MouseDownHere, GlobalBTM.Height - 70)
                    gMouseDown.DrawLine(Pens.Red, MouseUpHere, 10, MouseUpHere, GlobalBTM.Height - 70)
                ElseIf HaveToDraw = Annotation.Cytobands Then
                    gMouseDown.DrawLine(Pens.Red, MouseDownHere, 10, MouseDownHere, GlobalBTM.Height - 50)
                    gMouseDown.DrawLine(Pens.Red, MouseUpHere, 10, MouseUpHere, GlobalBTM.Height - 50)
                End If
            End If
            p1.Image = Tempbtm
            gpExportOptions.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' When unzoomed, a press starts a selection by fixing its first line. When zoomed, a press
    ''' performs the zoom button's click, which zooms back out.
    ''' </summary>
    Private Sub p1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles p1.MouseDown
        Dim Tempbtm As Bitmap

        If IsZoomed Then
            btnZoom.PerformClick()
            ' this calls the zoom botton click.
        Else
            ' The press is clamped to columns 20 to p1.Width - 29, so the line and the base-pair
            ' value derived from it stay on the axis.
            If e.X < 20 Then
                MouseDownHere = 20
            ElseIf e.X > p1.Width - 29 Then
                MouseDownHere = p1.Width - 29
            Else
                MouseDownHere = e.X
            End If

            Tempbtm = GlobalBTM.Clone
            gMouseDown = Graphics.FromImage(Tempbtm)
            If HaveToDraw = Annotation.None Then
                gMouseDown.DrawLine(Pens.Red, MouseDownHere, 10, MouseDownHere, GlobalBTM.Height - 31)
            ElseIf HaveToDraw = Annotation.CCDS Then
                gMouseDown.DrawLine(Pens.Red, MouseDownHere, 10, MouseDownHere, GlobalBTM.Height - 70)
            ElseIf HaveToDraw = Annotation.Cytobands Then
                gMouseDown.DrawLine(Pens.Red, MouseDownHere, 10, MouseDownHere, GlobalBTM.Height - 50)
            End If
            p1.Image = Tempbtm
            MouseIsDown = True
            btnZoom.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Leaving p1 mid-drag redraws through SetBTM, which draws lines only for the stored
    ''' MouseDownHere and MouseUpHere and drops the moving one. MouseIsDown stays set, so the drag
    ''' carries on if the pointer comes back.
    ''' </summary>
    Private Sub p1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles p1.MouseLeave
        If MouseIsDown Then
            SetBTM(GlobalBTM)
        End If
    End Sub

    ''' <summary>
    ''' While dragging, both lines are redrawn on a fresh clone of GlobalBTM on every move.
    ''' Otherwise, when an annotation strip is shown and the pointer is inside one of its rows, the
    ''' feature under the cursor is looked up and its name is shown in the title.
    ''' </summary>
    Private Sub p1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles p1.MouseMove
        Dim Tempbtm As Bitmap
        Dim thispoint, Imageheight As Integer
        If MouseIsDown Then
            If e.X < 20 Then
                thispoint = 20
            ElseIf e.X > p1.Width - 29 Then
                thispoint = p1.Width - 29
            Else
                thispoint = e.X
            End If
            Tempbtm = GlobalBTM.Clone
            gMouseDown = Graphics.FromImage(Tempbtm)

            If HaveToDraw = Annotation.None Then
                gMouseDown.DrawLine(Pens.Red, MouseDownHere, 10, MouseDownHere, GlobalBTM.Height - 31)
                gMouseDown.DrawLine(Pens.Red, thispoint, 10, thispoint, GlobalBTM.Height - 31)
            ElseIf HaveToDraw = Annotation.CCDS Then
                gMouseDown.DrawLine(Pens.Red, MouseDownHere, 10, MouseDownHere, GlobalBTM.Height - 70)
                gMouseDown.DrawLine(Pens.Red, thispoint, 10, thispoint, GlobalBTM.Height - 70)
            ElseIf HaveToDraw = Annotation.Cytobands Then
                gMouseDown.DrawLine(Pens.Red, MouseDownHere, 10, MouseDownHere, GlobalBTM.Height - 50)
                gMouseDown.DrawLine(Pens.Red, thispoint, 10, thispoint, GlobalBTM.Height - 50)
            End If
            gMouseDown.Dispose()
            Dim Shown As Image = p1.Image
            p1.Image = Tempbtm
            ' The clone that the last move showed is not used again; GlobalBTM is kept.
            If Shown IsNot GlobalBTM Then Shown.Dispose()
        ElseIf HaveToDraw = Annotation.CCDS Then
            Imageheight = p1.Height
            ' These are the forward and reverse CCDS rows that DrawCCDSImage draws 40 and 20 px
            ' above p1's bottom, each about 12 px tall. Both rows search the same CCDSDataMinimum
            ' array.
            If e.Y > Imageheight - 40 And e.Y < Imageheight - 28 Then
                If CCDSDataMinimum(cboChromosome.SelectedIndex + 1) IsNot Nothing Then
                    FindCCDSTitle(ProjectTypes.Feature.GeneForward, e.X)

                End If

            ElseIf e.Y > Imageheight - 20 And e.Y < Imageheight - 8 Then
                If CCDSDataMinimum(cboChromosome.SelectedIndex + 1) IsNot Nothing Then
                    FindCCDSTitle(ProjectTypes.Feature.GeneForward, e.X)

                End If
            End If

        ElseIf HaveToDraw = Annotation.Cytobands Then
            Imageheight = p1.Height
            ' The cytoband row that DrawCytobandsImage draws 20 px above p1's bottom.
            If e.Y > Imageheight - 20 And e.Y < Imageheight - 8 Then
                If CytoBands(cboChromosome.SelectedIndex + 1) IsNot Nothing Then
                    FindCytobandTitle(ProjectTypes.Feature.GeneForward, e.X)

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ends the drag. The release column is clamped to the plot like the press, and the selection
    ''' becomes available for export and zoom.
    ''' </summary>
    Private Sub p1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles p1.MouseUp
        Dim thispoint As Integer
        If MouseIsDown Then
            MouseUpHere = e.X
            MouseIsDown = False

            If e.X < 20 Then
                thispoint = 20
            ElseIf e.X > p1.Width - 29 Then
                thispoint = p1.Width - 29
            Else
                thispoint = e.X
            End If
            MouseUpHere = thispoint

            gpExportOptions.Enabled = True

        End If
    End Sub

#End Region

#Region "Export data"

    ''' <summary>
    ''' Writes a tab-delimited table for the selected region of the shown chromosome: two header
    ''' rows, then one row for each marker in range that is of the chosen type.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click

        If SomethingToWrite() = False Then
            MsgBox("Please select the fields to export from the 'Export options' panel.", MsgBoxStyle.Information, "No export fields selected")
            Exit Sub
        End If

        Dim SR As System.IO.StreamWriter
        Dim FileName As String = FileAccessClass.FileString(FileAccessClass.FileJob.SaveAs, "Save data as...", "Tab-delimited text file (*.txt)|*.txt")
        Dim NumberOfPatients As Integer, i As Integer, WriteRSName As Boolean
        Dim ColumsArray() As Boolean
        Dim Allpatients As String
        Dim CurrentChromosome, WidthIndividual As Integer
        Dim HorizontalScale As Single
        Dim StartInterval As Integer
        Dim NumberOftabs As String
        Dim Endinterval As Integer
        Dim Maximum As Integer
        ' The file dialog wrapper returns "Cancel" or an empty string when no file is chosen, and
        ' nothing is written then.
        If FileName = "Cancel" Then
            'No file chosen, exit
        ElseIf FileName = "" Then
            ' no file chosen, exit
        Else
            CurrentChromosome = cboChromosome.SelectedIndex + 1
            Try
                ' The span that ReDraw drew the selection with: chromosome 1's, or the shown one's.
                Maximum = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
                If chkFullSpan.Checked = False Then Maximum = CNVs(CurrentChromosome)(CNVs(CurrentChromosome).GetUpperBound(0)).ChromosomePosition
                ' As in ReDraw's zoom path, pixels are converted with the unzoomed scale, so the
                ' exported range is the selected window whether or not the view is zoomed.
                ' Example: 584 px over 250,000,000 bp with a selection from 312 to 458 exports
                ' positions from about 125,000,000 to 187,500,000.
                SetValues(WidthIndividual, HorizontalScale, Maximum)
                If MouseDownHere > MouseUpHere Then
                    StartInterval = (MouseUpHere - 20) / HorizontalScale
                    Endinterval = (MouseDownHere - 20) / HorizontalScale
                Else
                    StartInterval = (MouseDownHere - 20) / HorizontalScale
                    Endinterval = (MouseUpHere - 20) / HorizontalScale
                End If

                ' SNP rows carry an RS name column, so it is written unless only CNVs are
                ' exported.
                WriteRSName = Not rdoCNVOnly.Checked

                ' The flags come in the order CN state, log2 ratio, smooth signal, LOH, allele
                ' difference, and the Case numbers in the header loop follow the same order.
                ColumsArray = FieldsToWrite()
                Allpatients = ""
                NumberOftabs = ""
                ' Allpatients gets one tab-prefixed name per file. NumberOftabs gets one tab per
                ' file and pads each field title across its block of columns.
                For i = 0 To Affecteds.GetUpperBound(0)
                    Allpatients = Allpatients & vbTab & Affecteds(i).Substring(Affecteds(i).LastIndexOf("\") + 1)
                    NumberOftabs = NumberOftabs & vbTab
                Next i
                If Unaffecteds IsNot Nothing Then
                    If Unaffecteds.Length <> 0 Then
                        For i = 0 To Unaffecteds.GetUpperBound(0)
                            Allpatients = Allpatients & vbTab & Unaffecteds(i).Substring(Unaffecteds(i).LastIndexOf("\") + 1)
                            NumberOftabs = NumberOftabs & vbTab
                        Next i

                    End If

                End If

                SR = New System.IO.StreamWriter(FileName, False)
                ' The upper bound, one less than the number of individuals, is the value the
                ' markers' WriteLine methods receive.
                NumberOfPatients = Status.GetUpperBound(0)


                ' First header row: three empty columns above probeset, chromosome and position,
                ' then each chosen field's title followed by one tab per file, so the next title
                ' lands over the next block. Example with two files and CN state plus LOH chosen:
                ' the titles fall in columns 3 and 5, above the two file names repeated for each
                ' field.
                SR.Write(vbTab & vbTab & vbTab)
                For i = 0 To ColumsArray.GetUpperBound(0)
                    If ColumsArray(i) Then
                        Select Case i
                            Case 0
                                SR.Write("CN state" & NumberOftabs)
                            Case 1
                                SR.Write("Log(2) ratio" & NumberOftabs)
                            Case 2
                                SR.Write("Smooth signal" & NumberOftabs)
                            Case 3
                                SR.Write("LOH" & NumberOftabs)
                            Case 4
                                SR.Write("Allele difference" & NumberOftabs)
                        End Select
                    End If
                Next
                SR.Write(vbCrLf)
                'write the array
                SR.Write("Probeset" & vbTab & "Chromosome" & vbTab & "Position")
                ' The second header row repeats the file names once for each chosen field.
                For i = 0 To ColumsArray.GetUpperBound(0)
                    If ColumsArray(i) Then
                        SR.Write(Allpatients)
                    End If
                Next i
                If WriteRSName Then
                    SR.WriteLine(vbTab & "RS name")
                Else
                    SR.Write(vbCrLf)
                End If
                If rdoCNVOnly.Checked Then

                    For i = 0 To CNVs(CurrentChromosome).GetUpperBound(0)

                        ' The range bounds are inclusive and every marker on the chromosome is
                        ' checked, so rows come out in array order.
                        If CNVs(CurrentChromosome)(i).ChromosomePosition >= StartInterval AndAlso _
                            CNVs(CurrentChromosome)(i).ChromosomePosition <= Endinterval AndAlso _
                            CNVs(CurrentChromosome)(i).IsASNP = False Then
                            SR.WriteLine(CNVs(CurrentChromosome)(i).WriteLine(ColumsArray, NumberOfPatients, WriteRSName))
                        End If

                    Next i
                ElseIf rdoSNPsOnly.Checked Then

                    For i = 0 To CNVs(CurrentChromosome).GetUpperBound(0)

                        If CNVs(CurrentChromosome)(i).ChromosomePosition >= StartInterval AndAlso _
                            CNVs(CurrentChromosome)(i).ChromosomePosition <= Endinterval AndAlso _
                            CNVs(CurrentChromosome)(i).IsASNP = True Then
                            SR.WriteLine(CType(CNVs(CurrentChromosome)(i), SNP).WriteLine(ColumsArray, NumberOfPatients, WriteRSName))
                        End If

                    Next i
                ElseIf rdoCNVsAndSNPs.Checked Then
                    For i = 0 To CNVs(CurrentChromosome).GetUpperBound(0)

                        If CNVs(CurrentChromosome)(i).ChromosomePosition >= StartInterval AndAlso _
                            CNVs(CurrentChromosome)(i).ChromosomePosition <= Endinterval Then
                            If CNVs(CurrentChromosome)(i).IsASNP = False Then
                                SR.WriteLine(CNVs(CurrentChromosome)(i).WriteLine(ColumsArray, NumberOfPatients, WriteRSName))
                            Else
                                SR.WriteLine(CType(CNVs(CurrentChromosome)(i), SNP).WriteLine(ColumsArray, NumberOfPatients, WriteRSName))
                            End If
                        End If

                    Next i

                End If

            Catch ex As System.IO.IOException
                ' An IOException is reported as a file that is in use; any other failure is
                ' reported as a write error. Finally closes the writer whether or not writing
                ' succeeded.
                MsgBox("Could not create the file, is a file with the same name open in another application", MsgBoxStyle.Information, "Error")
            Catch ex As System.Exception
                MsgBox("Could not write data to the file", MsgBoxStyle.Information, "Error")
            Finally
                If SR IsNot Nothing Then
                    SR.Close()
                End If
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Builds the export column flags from the checkboxes. LOH and allele difference count only
    ''' when SNPs are included, and only when fully checked, not indeterminate.
    ''' </summary>
    Private Function FieldsToWrite() As Boolean()
        ' Decides which fields to write

        Dim ReturnArray(4) As Boolean

        If chkCNState.Checked Then
            ReturnArray(0) = True
        End If

        If chkLogRatio.Checked Then
            ReturnArray(1) = True
        End If
        If chkSmoothSignal.Checked Then
            ReturnArray(2) = True
        End If
        If rdoCNVOnly.Checked = False Then
            If chkLOH.CheckState = CheckState.Checked Then
                ReturnArray(3) = True
            End If
            If chkAlleleDifference.CheckState = CheckState.Checked Then
                ReturnArray(4) = True
            End If
        End If
        FieldsToWrite = ReturnArray
    End Function

    ''' <summary>
    ''' Applies the same tests as FieldsToWrite, but only answers whether any column is chosen. With
    ''' none chosen it reaches End Function and returns the default False.
    ''' </summary>
    Private Function SomethingToWrite() As Boolean
        ' Decides if anything has to be written.

        If chkCNState.Checked Then
            Return True
        End If

        If chkLogRatio.Checked Then
            Return True
        End If
        If chkSmoothSignal.Checked Then
            Return True
        End If
        If rdoCNVOnly.Checked = False Then
            If chkLOH.CheckState = CheckState.Checked Then
                Return True
            End If
            If chkAlleleDifference.CheckState = CheckState.Checked Then
                Return True
            End If
        End If
    End Function

#End Region

#Region "Save image button"

    ''' <summary>
    ''' Saves GlobalBTM: the current plot with any annotation strip but without the selection lines.
    ''' </summary>
    Private Sub btmSaveImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSaveImage.Click

        ' Saves the current image
        Dim FileSaveAs As String
        FileSaveAs = FileAccessClass.FileString(FileAccessClass.FileJob.SaveAs, "Save current image as...", "Bitmap (*.bmp)|*.bmp")

        If FileSaveAs = "Cancel" Then
            'Cancel, exit
        ElseIf FileSaveAs = "" Then
            ' no file chosen, exit
        Else
            ' save the file
            Try
                GlobalBTM.Save(FileSaveAs)
            Catch ex As System.IO.IOException
                MsgBox("Could not create the file, is a file with the same name open in another application", MsgBoxStyle.Information, "Error")
            Catch ex As System.Exception
                MsgBox("Could not write data to the file", MsgBoxStyle.Information, "Error")
            End Try
        End If

    End Sub

#End Region
#Region "Part for expanding the CN value for the current image"

    ''' <summary>
    ''' Keeps the export button enabled exactly when at least one column would be written.
    ''' </summary>
    Private Sub chkFields_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCNState.CheckedChanged, chkSmoothSignal.CheckedChanged, chkLOH.CheckedChanged, chkLogRatio.CheckedChanged, chkAlleleDifference.CheckedChanged
        'Checks whether or not to enable the export button

        btnExport.Enabled = SomethingToWrite()
    End Sub

    ''' <summary>
    ''' IsZoomed is changed before ReDraw, because ReDraw reads it to choose between the full axis
    ''' and the selection window. Panning is enabled only while zoomed.
    ''' </summary>
    Private Sub btnZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoom.Click
        ' Zoom in or out on the current image depending on if the image is already zoomed.

        Dim newStatus As Boolean


        If IsZoomed Then
            IsZoomed = False
            ReDraw()
            btnZoom.Text = "Zoom in"
            newStatus = False


        Else
            IsZoomed = True
            ReDraw()
            btnZoom.Text = "Zoom out"
            newStatus = True

        End If
        btnLeft.Enabled = newStatus
        btnRight.Enabled = newStatus

    End Sub

    ''' <summary>
    ''' Moves the selection left by 90% of its width in unzoomed pixels, then redraws the zoomed
    ''' window. Example: 300 to 400 becomes 210 to 310. At the left edge, the end that passes 20 is
    ''' pinned there and the other is placed Difference away, so 100 to 200 becomes 20 to 110, and
    ''' the button turns off.
    ''' </summary>
    Private Sub btnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeft.Click
        ' Moves the zoomed image to the left 90% of the widt
        Dim Difference As Integer = Math.Abs(MouseDownHere - MouseUpHere) * 0.9
        MouseDownHere = MouseDownHere - Difference
        MouseUpHere = MouseUpHere - Difference
        If MouseUpHere < 20 Then
            MouseUpHere = 20
            MouseDownHere = MouseUpHere + Difference
            btnLeft.Enabled = False
        End If
        If MouseDownHere < 20 Then
            MouseDownHere = 20
            MouseUpHere = MouseDownHere + Difference
            btnLeft.Enabled = False
        End If
        btnRight.Enabled = True
        ReDraw()

    End Sub

    ''' <summary>
    ''' Mirror of btnLeft, bounded by p1.Width - 29. The end that passes that edge is pinned there,
    ''' the other is placed Difference away, and the button turns off.
    ''' </summary>
    Private Sub btnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        ' Moves the image to the right 90% of the width.
        Dim Difference As Integer = Math.Abs(MouseDownHere - MouseUpHere) * 0.9
        MouseDownHere = MouseDownHere + Difference
        MouseUpHere = MouseUpHere + Difference

        If MouseUpHere > p1.Width - 29 Then
            MouseUpHere = p1.Width - 29
            MouseDownHere = MouseUpHere - Difference
            btnRight.Enabled = False
        End If
        If MouseDownHere > p1.Width - 29 Then
            MouseDownHere = p1.Width - 29
            MouseUpHere = MouseDownHere - Difference
            btnRight.Enabled = False
        End If
        btnLeft.Enabled = True
        ReDraw()
    End Sub

    Private Sub SetRegionLabel(ByVal StartBp As Integer, ByVal Interval As Integer)
        ' Sets the data in the 'Data selection options' panel
        lblRegion.Text = "Interval starts at " & ToNumberString(StartBp) & " bp and ends at " & ToNumberString(StartBp + Interval) & " bp"
    End Sub

    ''' <summary>
    ''' Draws the CCDS features that overlap the window onto the current Databtm: forward-strand
    ''' features in green on the upper row and reverse-strand ones in orange on the lower row. It
    ''' then shows the bitmap again. Negative ends, which ReDraw passes when unzoomed, mean the
    ''' range from 0 to the end of chromosome 1.
    ''' </summary>
    Private Sub DrawCCDSImage(ByVal chromosome As Integer, ByVal StartPoint As Integer, ByVal Endpoint As Integer)
        ' Draws the CCDS data

        Dim g As Graphics = System.Drawing.Graphics.FromImage(Databtm)
        Dim i As Integer
        Dim TotalScale As Integer
        Dim WidthIndividual As Integer
        Dim PlaceForward As Point
        Dim PlaceReverse As Point
        Dim HorizontalScale As Single
        'Set the start and end points.
        If StartPoint < 0 Or Endpoint < 0 Then
            StartPoint = 0
            Endpoint = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
        End If
        ' The scale must match the plot's: the full axis when unzoomed, the window length when
        ' zoomed.
        If IsZoomed = False Then
            If chkFullSpan.Checked Then
                TotalScale = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
            Else
                TotalScale = CNVs(chromosome)(CNVs(chromosome).GetUpperBound(0)).ChromosomePosition
            End If

        Else
            TotalScale = Math.Abs(Endpoint - StartPoint)
        End If

        SetValues(WidthIndividual, HorizontalScale, TotalScale)

        ' Each row point carries StartPoint as X and its row height as Y; both are passed to the
        ' feature's Draw along with the pixel scale.
        PlaceForward.X = StartPoint
        PlaceReverse.X = StartPoint
        If CCDSDataMinimum(chromosome) IsNot Nothing Then
            PlaceForward.Y = p1.Height - 40
            PlaceReverse.Y = p1.Height - 20

            'Search and draw the CCDS data.
            For i = 0 To CCDSData(chromosome).GetUpperBound(0)
                ' A feature is drawn when it overlaps the window, that is, when it ends after the
                ' start and starts before the end.
                If CCDSData(chromosome)(i).EndPlace > StartPoint And CCDSData(chromosome)(i).StartPlace < Endpoint Then
                    If CCDSData(chromosome)(i).Strand Then
                        CCDSData(chromosome)(i).Draw(g, Brushes.Green, HorizontalScale, PlaceForward)
                    Else
                        CCDSData(chromosome)(i).Draw(g, Brushes.Orange, HorizontalScale, PlaceReverse)
                    End If
                End If
            Next i

        End If

        SetBTM(Databtm)

    End Sub

    ''' <summary>
    ''' Draws the cytobands that overlap the window onto the current Databtm, in one row 20 px above
    ''' p1's bottom, then shows the bitmap again.
    ''' </summary>
    Private Sub DrawCytobandsImage(ByVal chromosome As Integer, ByVal StartPoint As Integer, ByVal Endpoint As Integer)
        ' Draw the cytobands image along the x-axis.
        Dim g As Graphics = System.Drawing.Graphics.FromImage(Databtm)
        Dim i As Integer
        Dim TotalScale As Integer
        Dim WidthIndividual As Integer
        Dim PlaceForward As Point
        Dim HorizontalScale As Single
        Dim LabelPosition As Boolean
        'Set the end points of the image.
        If StartPoint < 0 Or Endpoint < 0 Then
            StartPoint = 0
            Endpoint = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
        End If
        If IsZoomed = False Then
            If chkFullSpan.Checked Then
                TotalScale = CNVs(1)(CNVs(1).GetUpperBound(0)).ChromosomePosition
            Else
                TotalScale = CNVs(chromosome)(CNVs(chromosome).GetUpperBound(0)).ChromosomePosition
            End If

        Else
            TotalScale = Math.Abs(Endpoint - StartPoint)
        End If

        SetValues(WidthIndividual, HorizontalScale, TotalScale)

        PlaceForward.X = StartPoint
        If CytoBands(chromosome) IsNot Nothing Then
            PlaceForward.Y = p1.Height - 20
            'Draw each cytoband.
            For i = 0 To CytoBands(chromosome).GetUpperBound(0)
                ' LabelPosition flips for every band in the array, drawn or not, so each band
                ' keeps the same alternating label position at any zoom.
                LabelPosition = Not LabelPosition
                If CytoBands(chromosome)(i).EndOfRegion > StartPoint And CytoBands(chromosome)(i).StartOfRegion < Endpoint Then
                    CytoBands(chromosome)(i).Draw(g, Brushes.Green, HorizontalScale, PlaceForward, LabelPosition)
                End If
            Next i

        End If

        SetBTM(Databtm)

    End Sub

    ''' <summary>
    ''' Turns the cursor column into a base-pair position and binary-searches CCDSDataMinimum with
    ''' CCDSSearchPlace. A hit puts the gene name in the title and a miss restores the chromosome
    ''' title. Only the GeneForward case is handled, and errors are ignored.
    ''' </summary>
    Private Sub FindCCDSTitle(ByVal SearchObject As ProjectTypes.Feature, ByVal CursorPoint As Integer)
        ' Draw the title of any clicked ccds item
        Dim PlaceInSequence As Integer, ChromosomeNumber As Integer

        Dim HorizontalScale As Single, WidthIndividual As Integer
        Try
            ChromosomeNumber = cboChromosome.SelectedIndex + 1

            ' The scale comes from the length of the window ReDraw last drew, and when zoomed the
            ' window start is added. Example: zoomed on 125,000,000 to 187,500,000 with 584 px,
            ' cursor column 312 gives about 31,250,000 + 125,000,000 = 156,250,000.
            If IsZoomed Then
                SetValues(WidthIndividual, HorizontalScale, Math.Abs(CurrentFragmentLengthBP))
                PlaceInSequence = CInt((CursorPoint - 20) / HorizontalScale) + CurentStartPointBPs


            Else
                SetValues(WidthIndividual, HorizontalScale, Math.Abs(CurrentFragmentLengthBP))
                PlaceInSequence = ((CursorPoint - 20) / HorizontalScale)

            End If
            Select Case SearchObject
                Case ProjectTypes.Feature.GeneForward
                    If CCDSDataMinimum(ChromosomeNumber) IsNot Nothing Then
                        'Search the data to find if the mouse is insde a ccds item
                        PlaceInSequence = Array.BinarySearch(CCDSDataMinimum(ChromosomeNumber), PlaceInSequence, New CCDSSearchPlace)
                        ' A non-negative result is a match. A negative one is the complement of an
                        ' insertion point and means no match.
                        If PlaceInSequence > -1 Then
                            'If it is, print the titls
                            Me.Text = " Gene- " & CCDSDataMinimum(ChromosomeNumber)(PlaceInSequence).Name
                        Else
                            Me.Text = "CNViewer: Chromosome " & (cboChromosome.SelectedIndex + 1).ToString
                        End If
                    End If
            End Select

        Catch ex As Exception
            ' Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same conversion and search as FindCCDSTitle, but over CytoBands with
    ''' CytoSearchPlace. The title joins the chromosome number and the band name.
    ''' </summary>
    Private Sub FindCytobandTitle(ByVal SearchObject As ProjectTypes.Feature, ByVal CursorPoint As Integer)
        'Print the title of any clicked cytoband item
        Dim PlaceInSequence As Integer, ChromosomeNumber As Integer

        Dim HorizontalScale As Single, WidthIndividual As Integer
        Try
            ChromosomeNumber = cboChromosome.SelectedIndex + 1

            If IsZoomed Then
                SetValues(WidthIndividual, HorizontalScale, Math.Abs(CurrentFragmentLengthBP))
                PlaceInSequence = CInt((CursorPoint - 20) / HorizontalScale) + CurentStartPointBPs


            Else
                SetValues(WidthIndividual, HorizontalScale, Math.Abs(CurrentFragmentLengthBP))
                PlaceInSequence = ((CursorPoint - 20) / HorizontalScale)

            End If
            If CytoBands(ChromosomeNumber) IsNot Nothing Then
                'Search the data to find if the mouse is insde a cytoband item
                PlaceInSequence = Array.BinarySearch(CytoBands(ChromosomeNumber), PlaceInSequence, New CytoSearchPlace)
                If PlaceInSequence > -1 Then
                    'If it is, print the titls
                    Me.Text = " Cytogenetic band - " & (cboChromosome.SelectedIndex + 1).ToString & CytoBands(ChromosomeNumber)(PlaceInSequence).Name
                Else
                    Me.Text = "CNViewer: Chromosome " & (cboChromosome.SelectedIndex + 1).ToString
                End If

            End If


        Catch ex As Exception
            ' nothing

        End Try
    End Sub

    ''' <summary>
    ''' Switching between the per-chromosome scale and chromosome 1's scale changes every
    ''' pixel-to-bp mapping, so the selection and zoom are cleared.
    ''' </summary>
    Private Sub chkFullSpan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFullSpan.CheckedChanged
        ' Disable the view options.
        MouseIsDown = False
        MouseDownHere = -1
        MouseUpHere = -1
        gpExportOptions.Enabled = False
        IsZoomed = False
        btnZoom.Text = "Zoom in"
        btnLeft.Enabled = False
        btnRight.Enabled = False
        btnZoom.Enabled = False
        ReDraw()
    End Sub

    ''' <summary>
    ''' Stores the chosen annotation and redraws, because the choice changes the panel heights. Only
    ''' the checked sender acts, so each change redraws once.
    ''' </summary>
    Private Sub rboAnnotation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rboCCDS.CheckedChanged, rboCytoBands.CheckedChanged, rboNone.CheckedChanged

        If CType(sender, RadioButton).Checked Then

            Select Case CType(sender, RadioButton).Name
                Case ""
                    HaveToDraw = Annotation.None
                Case rboCCDS.Name
                    HaveToDraw = Annotation.CCDS
                Case rboCytoBands.Name
                    HaveToDraw = Annotation.Cytobands
                Case rboNone.Name
                    HaveToDraw = Annotation.None
            End Select
            ReDraw()
        End If

    End Sub
#End Region
End Class
