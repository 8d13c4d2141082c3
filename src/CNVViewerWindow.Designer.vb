<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CNVViewerWindow
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CNVViewerWindow))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnToggle = New System.Windows.Forms.Button()
        Me.cboSecondaryView = New System.Windows.Forms.ComboBox()
        Me.cboPrimaryView = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.p1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboChromosome = New System.Windows.Forms.ComboBox()
        Me.rdoSNPsOnly = New System.Windows.Forms.RadioButton()
        Me.rdoCNVOnly = New System.Windows.Forms.RadioButton()
        Me.rdoCNVsAndSNPs = New System.Windows.Forms.RadioButton()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.tRedraw = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cboColour = New System.Windows.Forms.ComboBox()
        Me.chkSeparatePanel = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboFiles = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gpExportOptions = New System.Windows.Forms.GroupBox()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.chkAlleleDifference = New System.Windows.Forms.CheckBox()
        Me.chkLOH = New System.Windows.Forms.CheckBox()
        Me.chkSmoothSignal = New System.Windows.Forms.CheckBox()
        Me.chkLogRatio = New System.Windows.Forms.CheckBox()
        Me.chkCNState = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btmSaveImage = New System.Windows.Forms.Button()
        Me.btnZoom = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.chkFullSpan = New System.Windows.Forms.CheckBox()
        Me.btnLeft = New System.Windows.Forms.Button()
        Me.btnRight = New System.Windows.Forms.Button()
        Me.lblRegion = New System.Windows.Forms.Label()
        Me.rboNone = New System.Windows.Forms.RadioButton()
        Me.rboCytoBands = New System.Windows.Forms.RadioButton()
        Me.rboCCDS = New System.Windows.Forms.RadioButton()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.p1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.gpExportOptions.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.btnToggle)
        Me.GroupBox1.Controls.Add(Me.cboSecondaryView)
        Me.GroupBox1.Controls.Add(Me.cboPrimaryView)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 358)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(640, 45)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "View options"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(416, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(136, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Toggle between each view"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(198, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(82, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Alternative view"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Primary view"
        '
        'btnToggle
        '
        Me.btnToggle.Location = New System.Drawing.Point(559, 16)
        Me.btnToggle.Name = "btnToggle"
        Me.btnToggle.Size = New System.Drawing.Size(75, 23)
        Me.btnToggle.TabIndex = 6
        Me.btnToggle.Text = "Toggle"
        Me.btnToggle.UseVisualStyleBackColor = True
        '
        'cboSecondaryView
        '
        Me.cboSecondaryView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSecondaryView.FormattingEnabled = True
        Me.cboSecondaryView.Location = New System.Drawing.Point(286, 18)
        Me.cboSecondaryView.Name = "cboSecondaryView"
        Me.cboSecondaryView.Size = New System.Drawing.Size(114, 21)
        Me.cboSecondaryView.TabIndex = 7
        '
        'cboPrimaryView
        '
        Me.cboPrimaryView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrimaryView.FormattingEnabled = True
        Me.cboPrimaryView.Location = New System.Drawing.Point(78, 18)
        Me.cboPrimaryView.Name = "cboPrimaryView"
        Me.cboPrimaryView.Size = New System.Drawing.Size(114, 21)
        Me.cboPrimaryView.TabIndex = 6
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.p1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(640, 289)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "CNV data"
        '
        'p1
        '
        Me.p1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.p1.Location = New System.Drawing.Point(3, 16)
        Me.p1.Name = "p1"
        Me.p1.Size = New System.Drawing.Size(634, 270)
        Me.p1.TabIndex = 0
        Me.p1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Chromosome"
        '
        'cboChromosome
        '
        Me.cboChromosome.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChromosome.FormattingEnabled = True
        Me.cboChromosome.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "X", "Y"})
        Me.cboChromosome.Location = New System.Drawing.Point(80, 18)
        Me.cboChromosome.Name = "cboChromosome"
        Me.cboChromosome.Size = New System.Drawing.Size(44, 21)
        Me.cboChromosome.TabIndex = 4
        '
        'rdoSNPsOnly
        '
        Me.rdoSNPsOnly.AutoSize = True
        Me.rdoSNPsOnly.Location = New System.Drawing.Point(210, 19)
        Me.rdoSNPsOnly.Name = "rdoSNPsOnly"
        Me.rdoSNPsOnly.Size = New System.Drawing.Size(74, 17)
        Me.rdoSNPsOnly.TabIndex = 6
        Me.rdoSNPsOnly.Text = "SNPs only"
        Me.rdoSNPsOnly.UseVisualStyleBackColor = True
        '
        'rdoCNVOnly
        '
        Me.rdoCNVOnly.AutoSize = True
        Me.rdoCNVOnly.Location = New System.Drawing.Point(130, 19)
        Me.rdoCNVOnly.Name = "rdoCNVOnly"
        Me.rdoCNVOnly.Size = New System.Drawing.Size(74, 17)
        Me.rdoCNVOnly.TabIndex = 5
        Me.rdoCNVOnly.Text = "CNVs only"
        Me.rdoCNVOnly.UseVisualStyleBackColor = True
        '
        'rdoCNVsAndSNPs
        '
        Me.rdoCNVsAndSNPs.AutoSize = True
        Me.rdoCNVsAndSNPs.Location = New System.Drawing.Point(290, 19)
        Me.rdoCNVsAndSNPs.Name = "rdoCNVsAndSNPs"
        Me.rdoCNVsAndSNPs.Size = New System.Drawing.Size(103, 17)
        Me.rdoCNVsAndSNPs.TabIndex = 7
        Me.rdoCNVsAndSNPs.Text = "SNPs and CNVs"
        Me.rdoCNVsAndSNPs.UseVisualStyleBackColor = True
        '
        'btnQuit
        '
        Me.btnQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnQuit.Location = New System.Drawing.Point(19, 566)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(75, 23)
        Me.btnQuit.TabIndex = 7
        Me.btnQuit.Text = "Close"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.rdoCNVsAndSNPs)
        Me.GroupBox3.Controls.Add(Me.cboChromosome)
        Me.GroupBox3.Controls.Add(Me.rdoCNVOnly)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.rdoSNPsOnly)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 307)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(402, 45)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Data options"
        '
        'tRedraw
        '
        Me.tRedraw.Interval = 250
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.cboColour)
        Me.GroupBox4.Controls.Add(Me.chkSeparatePanel)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.cboFiles)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 409)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(640, 45)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Overlay options"
        '
        'cboColour
        '
        Me.cboColour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboColour.FormattingEnabled = True
        Me.cboColour.Items.AddRange(New Object() {"Black", "Blue", "Grey", "Green", "Red", "White"})
        Me.cboColour.Location = New System.Drawing.Point(395, 18)
        Me.cboColour.Name = "cboColour"
        Me.cboColour.Size = New System.Drawing.Size(85, 21)
        Me.cboColour.TabIndex = 3
        '
        'chkSeparatePanel
        '
        Me.chkSeparatePanel.AutoSize = True
        Me.chkSeparatePanel.Location = New System.Drawing.Point(500, 20)
        Me.chkSeparatePanel.Name = "chkSeparatePanel"
        Me.chkSeparatePanel.Size = New System.Drawing.Size(133, 17)
        Me.chkSeparatePanel.TabIndex = 4
        Me.chkSeparatePanel.Text = "View in separate panel"
        Me.chkSeparatePanel.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(303, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Colour of overlay"
        '
        'cboFiles
        '
        Me.cboFiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFiles.FormattingEnabled = True
        Me.cboFiles.Location = New System.Drawing.Point(64, 18)
        Me.cboFiles.Name = "cboFiles"
        Me.cboFiles.Size = New System.Drawing.Size(233, 21)
        Me.cboFiles.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Individual"
        '
        'gpExportOptions
        '
        Me.gpExportOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gpExportOptions.Controls.Add(Me.btnExport)
        Me.gpExportOptions.Controls.Add(Me.chkAlleleDifference)
        Me.gpExportOptions.Controls.Add(Me.chkLOH)
        Me.gpExportOptions.Controls.Add(Me.chkSmoothSignal)
        Me.gpExportOptions.Controls.Add(Me.chkLogRatio)
        Me.gpExportOptions.Controls.Add(Me.chkCNState)
        Me.gpExportOptions.Controls.Add(Me.Label4)
        Me.gpExportOptions.Enabled = False
        Me.gpExportOptions.Location = New System.Drawing.Point(12, 509)
        Me.gpExportOptions.Name = "gpExportOptions"
        Me.gpExportOptions.Size = New System.Drawing.Size(543, 45)
        Me.gpExportOptions.TabIndex = 6
        Me.gpExportOptions.TabStop = False
        Me.gpExportOptions.Text = "Export options"
        '
        'btnExport
        '
        Me.btnExport.Enabled = False
        Me.btnExport.Location = New System.Drawing.Point(461, 16)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.TabIndex = 6
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'chkAlleleDifference
        '
        Me.chkAlleleDifference.AutoSize = True
        Me.chkAlleleDifference.Location = New System.Drawing.Point(357, 20)
        Me.chkAlleleDifference.Name = "chkAlleleDifference"
        Me.chkAlleleDifference.Size = New System.Drawing.Size(101, 17)
        Me.chkAlleleDifference.TabIndex = 5
        Me.chkAlleleDifference.Text = "Allele difference"
        Me.chkAlleleDifference.UseVisualStyleBackColor = True
        '
        'chkLOH
        '
        Me.chkLOH.AutoSize = True
        Me.chkLOH.Location = New System.Drawing.Point(303, 20)
        Me.chkLOH.Name = "chkLOH"
        Me.chkLOH.Size = New System.Drawing.Size(48, 17)
        Me.chkLOH.TabIndex = 4
        Me.chkLOH.Text = "LOH"
        Me.chkLOH.UseVisualStyleBackColor = True
        '
        'chkSmoothSignal
        '
        Me.chkSmoothSignal.AutoSize = True
        Me.chkSmoothSignal.Location = New System.Drawing.Point(205, 20)
        Me.chkSmoothSignal.Name = "chkSmoothSignal"
        Me.chkSmoothSignal.Size = New System.Drawing.Size(92, 17)
        Me.chkSmoothSignal.TabIndex = 3
        Me.chkSmoothSignal.Text = "Smooth signal"
        Me.chkSmoothSignal.UseVisualStyleBackColor = True
        '
        'chkLogRatio
        '
        Me.chkLogRatio.AutoSize = True
        Me.chkLogRatio.Location = New System.Drawing.Point(123, 20)
        Me.chkLogRatio.Name = "chkLogRatio"
        Me.chkLogRatio.Size = New System.Drawing.Size(79, 17)
        Me.chkLogRatio.TabIndex = 2
        Me.chkLogRatio.Text = "Log(2) ratio"
        Me.chkLogRatio.UseVisualStyleBackColor = True
        '
        'chkCNState
        '
        Me.chkCNState.AutoSize = True
        Me.chkCNState.Location = New System.Drawing.Point(52, 20)
        Me.chkCNState.Name = "chkCNState"
        Me.chkCNState.Size = New System.Drawing.Size(67, 17)
        Me.chkCNState.TabIndex = 1
        Me.chkCNState.Text = "CN state"
        Me.chkCNState.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Export:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.btmSaveImage)
        Me.GroupBox5.Location = New System.Drawing.Point(561, 509)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(91, 45)
        Me.GroupBox5.TabIndex = 6
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Save image"
        '
        'btmSaveImage
        '
        Me.btmSaveImage.Location = New System.Drawing.Point(9, 16)
        Me.btmSaveImage.Name = "btmSaveImage"
        Me.btmSaveImage.Size = New System.Drawing.Size(75, 23)
        Me.btmSaveImage.TabIndex = 0
        Me.btmSaveImage.Text = "Save"
        Me.btmSaveImage.UseVisualStyleBackColor = True
        '
        'btnZoom
        '
        Me.btnZoom.Location = New System.Drawing.Point(529, 16)
        Me.btnZoom.Name = "btnZoom"
        Me.btnZoom.Size = New System.Drawing.Size(75, 23)
        Me.btnZoom.TabIndex = 8
        Me.btnZoom.Text = "Zoom in"
        Me.btnZoom.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.Controls.Add(Me.chkFullSpan)
        Me.GroupBox6.Controls.Add(Me.btnLeft)
        Me.GroupBox6.Controls.Add(Me.btnRight)
        Me.GroupBox6.Controls.Add(Me.lblRegion)
        Me.GroupBox6.Controls.Add(Me.btnZoom)
        Me.GroupBox6.Location = New System.Drawing.Point(12, 461)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(640, 45)
        Me.GroupBox6.TabIndex = 5
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Data selection options"
        '
        'chkFullSpan
        '
        Me.chkFullSpan.AutoSize = True
        Me.chkFullSpan.Checked = True
        Me.chkFullSpan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFullSpan.Location = New System.Drawing.Point(357, 19)
        Me.chkFullSpan.Name = "chkFullSpan"
        Me.chkFullSpan.Size = New System.Drawing.Size(137, 17)
        Me.chkFullSpan.TabIndex = 12
        Me.chkFullSpan.Text = "Scale to chromosome 1"
        Me.chkFullSpan.UseVisualStyleBackColor = True
        '
        'btnLeft
        '
        Me.btnLeft.Enabled = False
        Me.btnLeft.Location = New System.Drawing.Point(500, 16)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.Size = New System.Drawing.Size(23, 23)
        Me.btnLeft.TabIndex = 11
        Me.btnLeft.Text = "<"
        Me.btnLeft.UseVisualStyleBackColor = True
        '
        'btnRight
        '
        Me.btnRight.Enabled = False
        Me.btnRight.Location = New System.Drawing.Point(610, 16)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.Size = New System.Drawing.Size(23, 23)
        Me.btnRight.TabIndex = 10
        Me.btnRight.Text = ">"
        Me.btnRight.UseVisualStyleBackColor = True
        '
        'lblRegion
        '
        Me.lblRegion.AutoEllipsis = True
        Me.lblRegion.Location = New System.Drawing.Point(6, 21)
        Me.lblRegion.Name = "lblRegion"
        Me.lblRegion.Size = New System.Drawing.Size(345, 15)
        Me.lblRegion.TabIndex = 9
        Me.lblRegion.Text = "Select region: whole chromosome"
        '
        'rboNone
        '
        Me.rboNone.AutoSize = True
        Me.rboNone.Checked = True
        Me.rboNone.Location = New System.Drawing.Point(153, 19)
        Me.rboNone.Name = "rboNone"
        Me.rboNone.Size = New System.Drawing.Size(51, 17)
        Me.rboNone.TabIndex = 8
        Me.rboNone.TabStop = True
        Me.rboNone.Text = "None"
        Me.rboNone.UseVisualStyleBackColor = True
        '
        'rboCytoBands
        '
        Me.rboCytoBands.AutoSize = True
        Me.rboCytoBands.Location = New System.Drawing.Point(65, 18)
        Me.rboCytoBands.Name = "rboCytoBands"
        Me.rboCytoBands.Size = New System.Drawing.Size(81, 17)
        Me.rboCytoBands.TabIndex = 9
        Me.rboCytoBands.Text = "Cytogenetic"
        Me.rboCytoBands.UseVisualStyleBackColor = True
        '
        'rboCCDS
        '
        Me.rboCCDS.AutoSize = True
        Me.rboCCDS.Location = New System.Drawing.Point(6, 19)
        Me.rboCCDS.Name = "rboCCDS"
        Me.rboCCDS.Size = New System.Drawing.Size(54, 17)
        Me.rboCCDS.TabIndex = 10
        Me.rboCCDS.Text = "CCDS"
        Me.rboCCDS.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox7.Controls.Add(Me.rboNone)
        Me.GroupBox7.Controls.Add(Me.rboCytoBands)
        Me.GroupBox7.Controls.Add(Me.rboCCDS)
        Me.GroupBox7.Location = New System.Drawing.Point(418, 307)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(231, 45)
        Me.GroupBox7.TabIndex = 8
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Annotation data"
        '
        'CNVViewerWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(668, 601)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.gpExportOptions)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(684, 637)
        Me.Name = "CNVViewerWindow"
        Me.Text = "CNVviewer"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.p1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.gpExportOptions.ResumeLayout(False)
        Me.gpExportOptions.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoCNVsAndSNPs As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCNVOnly As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSNPsOnly As System.Windows.Forms.RadioButton
    Friend WithEvents cboChromosome As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents p1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents tRedraw As System.Windows.Forms.Timer
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSeparatePanel As System.Windows.Forms.CheckBox
    Friend WithEvents cboFiles As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboColour As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gpExportOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkAlleleDifference As System.Windows.Forms.CheckBox
    Friend WithEvents chkLOH As System.Windows.Forms.CheckBox
    Friend WithEvents chkSmoothSignal As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogRatio As System.Windows.Forms.CheckBox
    Friend WithEvents chkCNState As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents btmSaveImage As System.Windows.Forms.Button
    Friend WithEvents btnToggle As System.Windows.Forms.Button
    Friend WithEvents cboPrimaryView As System.Windows.Forms.ComboBox
    Friend WithEvents cboSecondaryView As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnZoom As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents lblRegion As System.Windows.Forms.Label
    Friend WithEvents btnLeft As System.Windows.Forms.Button
    Friend WithEvents btnRight As System.Windows.Forms.Button
    Friend WithEvents chkFullSpan As System.Windows.Forms.CheckBox
    Friend WithEvents rboCCDS As System.Windows.Forms.RadioButton
    Friend WithEvents rboCytoBands As System.Windows.Forms.RadioButton
    Friend WithEvents rboNone As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox


End Class
