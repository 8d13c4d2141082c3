<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CNViewerData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CNViewerData))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblAffecteds = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnAffecteds = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblUnaffecteds = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnUnaffecteds = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.btnAnalyse = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnQuit = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.lblCCDS = New System.Windows.Forms.Label
        Me.btnGene = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.lblCyto = New System.Windows.Forms.Label
        Me.btnCytogenetic = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.chkAffectedFile = New System.Windows.Forms.CheckBox
        Me.chkUnaffectedFile = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkAffectedFile)
        Me.GroupBox1.Controls.Add(Me.lblAffecteds)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnAffecteds)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 85)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Affected individulas"
        '
        'lblAffecteds
        '
        Me.lblAffecteds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAffecteds.AutoEllipsis = True
        Me.lblAffecteds.Location = New System.Drawing.Point(6, 61)
        Me.lblAffecteds.Name = "lblAffecteds"
        Me.lblAffecteds.Size = New System.Drawing.Size(315, 18)
        Me.lblAffecteds.TabIndex = 5
        Me.lblAffecteds.Text = "No set"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoEllipsis = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(444, 36)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "To enter the Affymetrix CNV data for the affected individuals, select the folder " & _
            "that contains the data files for the affected individuals by pressing the ‘Affect" & _
            "eds’ button."
        '
        'btnAffecteds
        '
        Me.btnAffecteds.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAffecteds.Location = New System.Drawing.Point(375, 56)
        Me.btnAffecteds.Name = "btnAffecteds"
        Me.btnAffecteds.Size = New System.Drawing.Size(75, 23)
        Me.btnAffecteds.TabIndex = 3
        Me.btnAffecteds.Text = "Affecteds"
        Me.btnAffecteds.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.chkUnaffectedFile)
        Me.GroupBox2.Controls.Add(Me.lblUnaffecteds)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.btnUnaffecteds)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 103)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(456, 86)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Unaffected individuals"
        '
        'lblUnaffecteds
        '
        Me.lblUnaffecteds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnaffecteds.AutoEllipsis = True
        Me.lblUnaffecteds.Location = New System.Drawing.Point(6, 62)
        Me.lblUnaffecteds.Name = "lblUnaffecteds"
        Me.lblUnaffecteds.Size = New System.Drawing.Size(315, 18)
        Me.lblUnaffecteds.TabIndex = 8
        Me.lblUnaffecteds.Text = "No set"
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoEllipsis = True
        Me.Label3.Location = New System.Drawing.Point(6, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(444, 37)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "To enter the Affymetrix CNV data for the unaffected individuals, select the folde" & _
            "r that contains the data files for the unaffected individuals by pressing the ‘Un" & _
            "affecteds’ button."
        '
        'btnUnaffecteds
        '
        Me.btnUnaffecteds.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUnaffecteds.Location = New System.Drawing.Point(375, 57)
        Me.btnUnaffecteds.Name = "btnUnaffecteds"
        Me.btnUnaffecteds.Size = New System.Drawing.Size(75, 23)
        Me.btnUnaffecteds.TabIndex = 6
        Me.btnUnaffecteds.Text = "Unaffecteds"
        Me.btnUnaffecteds.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.btnAnalyse)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 365)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(456, 100)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Analyse"
        '
        'btnAnalyse
        '
        Me.btnAnalyse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAnalyse.Enabled = False
        Me.btnAnalyse.Location = New System.Drawing.Point(375, 69)
        Me.btnAnalyse.Name = "btnAnalyse"
        Me.btnAnalyse.Size = New System.Drawing.Size(75, 23)
        Me.btnAnalyse.TabIndex = 6
        Me.btnAnalyse.Text = "Analyse"
        Me.btnAnalyse.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoEllipsis = True
        Me.Label5.Location = New System.Drawing.Point(6, 14)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(444, 52)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(21, 471)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(75, 23)
        Me.btnQuit.TabIndex = 4
        Me.btnQuit.Text = "Quit"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.lblCCDS)
        Me.GroupBox4.Controls.Add(Me.btnGene)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 195)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(456, 79)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Gene anotation"
        '
        'lblCCDS
        '
        Me.lblCCDS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCCDS.AutoEllipsis = True
        Me.lblCCDS.Location = New System.Drawing.Point(6, 55)
        Me.lblCCDS.Name = "lblCCDS"
        Me.lblCCDS.Size = New System.Drawing.Size(363, 18)
        Me.lblCCDS.TabIndex = 2
        Me.lblCCDS.Text = "Not set"
        '
        'btnGene
        '
        Me.btnGene.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGene.Location = New System.Drawing.Point(375, 50)
        Me.btnGene.Name = "btnGene"
        Me.btnGene.Size = New System.Drawing.Size(75, 23)
        Me.btnGene.TabIndex = 1
        Me.btnGene.Text = "Annotate"
        Me.btnGene.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoEllipsis = True
        Me.Label2.Location = New System.Drawing.Point(6, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(444, 31)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "To indicate the approximate location of genes relative to the observed features p" & _
            "ress the 'Annotate' button and select a CCDS annotation file. "
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.lblCyto)
        Me.GroupBox5.Controls.Add(Me.btnCytogenetic)
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 280)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(456, 79)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Cytogenetic anotation"
        '
        'lblCyto
        '
        Me.lblCyto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCyto.AutoEllipsis = True
        Me.lblCyto.Location = New System.Drawing.Point(6, 55)
        Me.lblCyto.Name = "lblCyto"
        Me.lblCyto.Size = New System.Drawing.Size(363, 18)
        Me.lblCyto.TabIndex = 2
        Me.lblCyto.Text = "Not set"
        '
        'btnCytogenetic
        '
        Me.btnCytogenetic.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCytogenetic.Location = New System.Drawing.Point(375, 50)
        Me.btnCytogenetic.Name = "btnCytogenetic"
        Me.btnCytogenetic.Size = New System.Drawing.Size(75, 23)
        Me.btnCytogenetic.TabIndex = 1
        Me.btnCytogenetic.Text = "Annotate"
        Me.btnCytogenetic.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoEllipsis = True
        Me.Label6.Location = New System.Drawing.Point(6, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(444, 31)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "To indicate the approximate location of the cytogenetic bands relative to the obs" & _
            "erved features press the 'Annotate' button and select a Ctyogenetic annotation f" & _
            "ile. "
        '
        'chkAffectedFile
        '
        Me.chkAffectedFile.AutoSize = True
        Me.chkAffectedFile.Location = New System.Drawing.Point(327, 60)
        Me.chkAffectedFile.Name = "chkAffectedFile"
        Me.chkAffectedFile.Size = New System.Drawing.Size(42, 17)
        Me.chkAffectedFile.TabIndex = 6
        Me.chkAffectedFile.Text = "File"
        Me.chkAffectedFile.UseVisualStyleBackColor = True
        '
        'chkUnaffectedFile
        '
        Me.chkUnaffectedFile.AutoSize = True
        Me.chkUnaffectedFile.Location = New System.Drawing.Point(327, 61)
        Me.chkUnaffectedFile.Name = "chkUnaffectedFile"
        Me.chkUnaffectedFile.Size = New System.Drawing.Size(42, 17)
        Me.chkUnaffectedFile.TabIndex = 9
        Me.chkUnaffectedFile.Text = "File"
        Me.chkUnaffectedFile.UseVisualStyleBackColor = True
        '
        'CNViewerData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 505)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CNViewerData"
        Me.Text = "CNViewer"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblAffecteds As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnAffecteds As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblUnaffecteds As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnUnaffecteds As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnAnalyse As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblCCDS As System.Windows.Forms.Label
    Friend WithEvents btnGene As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents lblCyto As System.Windows.Forms.Label
    Friend WithEvents btnCytogenetic As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkAffectedFile As System.Windows.Forms.CheckBox
    Friend WithEvents chkUnaffectedFile As System.Windows.Forms.CheckBox


End Class
