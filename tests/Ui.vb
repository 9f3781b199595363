''' <summary>
''' Runs frmClient as My.Application does and answers every window it opens, so that no test waits
''' on a modal box.
''' </summary>
Public Module Ui
    Public ReadOnly ExeFolder As String = Path.GetDirectoryName(GetType(frmClient).Assembly.Location)
    Public ReadOnly SetupIni As String = Path.Combine(ExeFolder, "SETUP.ini")

    ''' <summary>
    ''' The default instance that My.Application makes the main form, shown, with the About box that
    ''' Timer1 opens at start answered.
    ''' </summary>
    Public Function Start() As frmClient
        Dim f = Global.SocketClient.My.MyProject.Forms.frmClient
        Answer(Sub() f.Show(), DialogResult.OK)
        Return f
    End Function

    ''' <summary>
    ''' Runs action and answers, in order, each modal window opened meanwhile: a DialogResult closes
    ''' it with that result, a Sub(w) works the window itself; windows past the answers
    ''' get Cancel. Waits until every answer is used and returns each window's caption and message.
    ''' </summary>
    Public Function Answer(action As Action, ParamArray answers() As Object) As List(Of String)
        Dim seen As New List(Of String)
        Dim pending As New Queue(Of Object)(answers)
        Dim done As New HashSet(Of Form)
        Dim t As New Timer With {.Interval = 20}
        AddHandler t.Tick,
            Sub()
                For Each w As Form In Application.OpenForms
                    If w.Modal AndAlso w.Visible AndAlso done.Add(w) Then
                        ' Mono's message box keeps its text in this field; other windows have none.
                        Dim message = w.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        seen.Add(w.Text & "|" & If(message Is Nothing, "", message.GetValue(w)))
                        Dim reply = If(pending.Count > 0, pending.Dequeue(), DialogResult.Cancel)
                        If TypeOf reply Is DialogResult Then w.DialogResult = reply Else CType(reply, [Delegate]).DynamicInvoke(w)
                        Exit For
                    End If
                Next
            End Sub
        t.Start()
        Try
            action()
            Dim deadline = Now.AddSeconds(10)
            Do While pending.Count > 0 AndAlso Now < deadline
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
        Finally
            t.Dispose()
        End Try
        Assert.That(pending, [Is].Empty, "windows left unanswered; seen: " & String.Join(", ", seen))
        Return seen
    End Function

    ''' <summary>A private field of the form, read by name.</summary>
    Public Function Member(f As Object, name As String) As Object
        Return GetType(frmClient).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    ''' <summary>A private method of the form, called by name.</summary>
    Public Function Invoke(f As Object, name As String, ParamArray args() As Object) As Object
        Return GetType(frmClient).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, args)
    End Function
End Module

''' <summary>
''' A fresh main form for each test, with files in a temporary folder; SETUP.ini, written beside
''' the built exe, is removed again.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public MustInherit Class FormTest
    Protected F As frmClient
    Protected Temp As String

    <SetUp>
    Public Sub OpenForm()
        Temp = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Temp)
        F = Start()
    End Sub

    <TearDown>
    Public Sub CloseForm()
        For Each w In Application.OpenForms.Cast(Of Form)().Concat({F}).ToList()
            w.Dispose()
        Next
        RemoveSetup()
        Directory.Delete(Temp, True)
    End Sub

    Protected Shared Sub RemoveSetup()
        If File.Exists(SetupIni) Then
            File.SetAttributes(SetupIni, FileAttributes.Normal)
            File.Delete(SetupIni)
        End If
    End Sub

    ''' <summary>Selects the slot's node and picks the module, as a user does.</summary>
    Protected Sub Pick(slot As Integer, model As String)
        F.TreeView1.SelectedNode = F.TreeView1.Nodes(1).Nodes(slot)
        F.ComboBox1.Text = model
    End Sub

    ''' <summary>Answers a file dialog as a user does: the file's name typed, then Enter.</summary>
    Protected Shared Sub Choose(dialog As Form, file As String)
        dialog.ActiveControl.Text = file
        dialog.AcceptButton.PerformClick()
    End Sub

    Protected Function SaveAs(file As String) As List(Of String)
        Return Answer(Sub() F.保存ToolStripMenuItem.PerformClick(), Sub(w As Form) Choose(w, file), DialogResult.OK)
    End Function

    Protected Function OpenFile(file As String) As List(Of String)
        Return Answer(Sub() F.打开ToolStripMenuItem.PerformClick(), Sub(w As Form) Choose(w, file), DialogResult.OK)
    End Function

    ''' <summary>The slot nodes' texts, and what 16 unset slots read.</summary>
    Protected Function Slots() As String()
        Return F.TreeView1.Nodes(1).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    Protected Shared ReadOnly AllUnset As String() = Enumerable.Range(0, 16).Select(Function(n) "#" & n & " 未设置模块").ToArray()

    Protected Function Grid(column As Integer) As String()
        Dim values As New List(Of String)
        For Each row As DataGridViewRow In F.DataGridView1.Rows
            values.Add(CStr(row.Cells(column).Value))
        Next
        Return values.ToArray()
    End Function
End Class
