Imports System.Reflection

' The program's windows share one message loop, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Reaches the program's private members, answers its dialogs as a user would, and builds its
''' windows from the small files in data/.
''' </summary>
Friend Module Reach
    Private Const AnyMember As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Friend ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")

    ''' <summary>The texts of the message boxes closed by the last Answering call.</summary>
    Friend Messages As New List(Of String)
    ''' <summary>The viewer windows that the last Answering call saw open and closed.</summary>
    Friend Viewers As New List(Of CNVViewerWindow)

    ''' <summary>
    ''' Mono's file dialogs start in the desktop folder when the folder they remember is gone, and
    ''' refuse every path while that is missing too, as in a new home folder: the tests give them one.
    ''' </summary>
    Sub New()
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", NewFolder())
    End Sub

    Function GetField(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, AnyMember).GetValue(target)
    End Function

    Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, AnyMember).SetValue(target, value)
    End Sub

    Function Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethods(AnyMember Or BindingFlags.DeclaredOnly).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(target, args)
    End Function

    Function Find(ByVal window As Form, ByVal name As String) As Control
        Return window.Controls.Find(name, True)(0)
    End Function

    ''' <summary>Runs an event handler as the control's event would.</summary>
    Sub Click(ByVal target As Object, ByVal handler As String)
        Invoke(target, handler, Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Runs act while a timer answers each dialog it opens as a user would: the next path is chosen
    ''' (a folder in the tree, a file name typed in) and the dialog's button pressed, or Cancel where
    ''' the path is Nothing. Message boxes are read into Messages and closed with their button, and
    ''' a viewer window is kept in Viewers and closed. The button is pressed after the tick, so that
    ''' the timer can close a message of the dialog's own; a dialog still open after its answer, or
    ''' with no answer left, is cancelled and the test fails.
    ''' </summary>
    Sub Answering(ByVal act As Action, ByVal ParamArray paths() As String)
        Dim answers As New Queue(Of String)(paths)
        Dim timer As New Timer With {.Interval = 100}
        Dim answered As Form = Nothing, pressing, stuck As Boolean
        Messages.Clear()
        Viewers.Clear()
        AddHandler timer.Tick, Sub()
                                   For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If TypeOf shown Is CNVViewerWindow Then
                                           Viewers.Add(DirectCast(shown, CNVViewerWindow))
                                           shown.Close()
                                       ElseIf shown.GetType().Name = "MessageBoxForm" Then
                                           Messages.Add(CStr(GetField(shown, "msgbox_text")))
                                           DirectCast(GetField(shown, "buttons"), Button())(0).PerformClick()
                                       ElseIf shown.GetType().Name = "DialogForm" AndAlso shown.Visible AndAlso Not pressing Then
                                           stuck = stuck OrElse shown Is answered OrElse answers.Count = 0
                                           Dim reply As String = If(stuck, Nothing, answers.Dequeue())
                                           answered = shown
                                           pressing = True
                                           shown.BeginInvoke(New MethodInvoker(Sub()
                                                                                   Try
                                                                                       Answer(shown, reply)
                                                                                   Catch
                                                                                       ' Left open, the dialog is cancelled at the next tick.
                                                                                   End Try
                                                                                   pressing = False
                                                                               End Sub))
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            act()
            Assert.False(stuck, "A dialog was still open after its answer, or had none: " & String.Join(" ", Messages))
        Finally
            timer.Dispose()
        End Try
    End Sub

    Private Sub Answer(ByVal dialog As Form, ByVal choice As String)
        Dim controls As List(Of Control) = dialog.Controls.Cast(Of Control)().ToList()
        Dim buttons As List(Of Button) = controls.OfType(Of Button)().ToList()
        If choice Is Nothing Then
            buttons.First(Function(b) b.Text = "Cancel").PerformClick()
            Return
        End If
        Dim folders As TreeView = controls.OfType(Of TreeView)().FirstOrDefault(Function(c) c.GetType().Name = "FolderBrowserTreeView")
        If folders IsNot Nothing Then
            ' Opens the folders on the way down the tree, through My Computer where the chosen one
            ' is not below the desktop, and selects it.
            Dim node As TreeNode = folders.Nodes(0)
            Do Until choice.TrimEnd("/"c) = RealPath(node)
                node.Expand()
                Dim children As List(Of TreeNode) = node.Nodes.Cast(Of TreeNode)().ToList()
                node = children.Where(Function(child) (choice & "/").StartsWith(RealPath(child).TrimEnd("/"c) & "/")).OrderBy(Function(child) RealPath(child).Length).LastOrDefault()
                If node Is Nothing Then node = children.First(Function(child) RealPath(child).StartsWith("MyComputer"))
            Loop
            folders.SelectedNode = node
            buttons.First(Function(b) b.Text = "OK").PerformClick()
        Else
            controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = choice
            buttons.First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
        End If
    End Sub

    Private Function RealPath(ByVal node As TreeNode) As String
        Return CStr(node.GetType().GetProperty("RealPath", AnyMember).GetValue(node))
    End Function

    ''' <summary>A new empty folder for one test.</summary>
    Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "cnvviewer-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>A file of the given lines in a new folder.</summary>
    Function Written(ByVal ParamArray lines() As String) As String
        Dim file As String = Path.Combine(NewFolder(), "member.txt")
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ''' <summary>
    ''' The main window after Analyse, run as btnAnalyse_Click runs it on the fields that the
    ''' buttons set. The annotation is loaded by the window's own loaders when asked for.
    ''' </summary>
    Function Analysed(ByVal affecteds() As String, ByVal unaffecteds() As String, Optional ByVal annotated As Boolean = False) As CNViewerData
        Dim main As New CNViewerData()
        SetField(main, "Affecteds", affecteds)
        SetField(main, "Unaffecteds", unaffecteds)
        If annotated Then
            SetField(main, "CCDSIDFields", New CCDSFields(Path.Combine(Data, "ccds.txt")))
            Invoke(main, "GetCCDSData")
            Invoke(main, "GetCytogeneticData", Path.Combine(Data, "cytoband.txt"))
        End If
        Assert.True(CBool(Invoke(main, "Analyse")))
        Return main
    End Function

    ''' <summary>The two affected and one unaffected files in data/.</summary>
    Function Family(Optional ByVal annotated As Boolean = False) As CNViewerData
        Return Analysed(Directory.GetFiles(Path.Combine(Data, "affected")).OrderBy(Function(f) f).ToArray(), _
                        {Path.Combine(Data, "unaffected", "unaff1.txt")}, annotated)
    End Function

    ''' <summary>
    ''' The viewer window built from the main window's fields as btnAnalyse_Click builds it, shown
    ''' so that its Load handler runs.
    ''' </summary>
    Function Viewer(ByVal main As CNViewerData) As CNVViewerWindow
        Dim args() As Object = {"CNVs", "Status", "Affecteds", "Unaffecteds", "Indexes", "CCDSData", "CCDSMinimumSet", "CCDSIndex", "CytoBands"}.Select(Function(name) GetField(main, name)).ToArray()
        Dim window As CNVViewerWindow = DirectCast(Activator.CreateInstance(GetType(CNVViewerWindow), AnyMember, Nothing, args, Nothing), CNVViewerWindow)
        window.Show()
        Return window
    End Function

    ''' <summary>The markers of one chromosome, as the program holds them.</summary>
    Function Markers(ByVal owner As Object, ByVal chromosome As Integer) As CNV()
        Return DirectCast(GetField(owner, "CNVs"), Collections.IEnumerable())(chromosome).Cast(Of CNV)().ToArray()
    End Function
End Module
