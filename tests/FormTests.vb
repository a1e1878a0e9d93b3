' Drives the RXDataEditor form as a user would, on data folders that data.rb makes.
Public Class FormTests
    ''' <summary>
    ''' Each test makes a fresh temporary folder, filled through data.rb when map ids are given, and
    ''' opens it in an editor form by clicking the folder menu item while a timer accepts the modal
    ''' dialog. Tests then select nodes, type and click as a user would, and check the tree, editor
    ''' and status label. After the form is disposed, saved notes are read back through data.rb's
    ''' note command, whose UTF-8 output this helper returns. My.Settings.DataDir is shared across
    ''' tests: one test sets it, and every folder opening overwrites it.
    ''' </summary>
    Private Shared Function Ruby(ParamArray args() As String) As String
        Dim info As New ProcessStartInfo("ruby", "data.rb " & String.Join(" ", args))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.StandardOutputEncoding = Text.Encoding.UTF8
        Using process = Diagnostics.Process.Start(info)
            Dim output = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>
    ''' The random file name keeps each test's folder apart. data.rb runs only when ids are given,
    ''' so MakeData() leaves the folder empty. With "1" and "3", the tests expect Actors.rxdata,
    ''' Tilesets.rxdata, Map001.rxdata and Map003.rxdata.
    ''' </summary>
    Private Shared Function MakeData(ParamArray mapIds() As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        If mapIds.Length > 0 Then Ruby(folder & " " & String.Join(" ", mapIds))
        Return folder
    End Function

    ''' <summary>Opens the folder through 文件 → 打开文件夹, confirming the dialog that preselects it.</summary>
    Private Shared Function OpenFolder(folder As String, Optional form As Global.RXDataEditor.RXDataEditor = Nothing) As Global.RXDataEditor.RXDataEditor
        ' Passing an existing form reuses its window, so a test can open a second folder into it.
        If form Is Nothing Then form = New Global.RXDataEditor.RXDataEditor()
        form.Show()
        ' Set before the click so that accepting the dialog confirms this folder.
        form.FolderBrowserDialog1.SelectedPath = folder
        ' The menu click opens a modal dialog and does not return until it closes. The timer ticks
        ' inside that dialog's message loop and treats any open form other than the editor that
        ' has an accept button as the dialog.
        Dim timer As New Timer()
        AddHandler timer.Tick, Sub()
                                   For Each dialog As Form In Application.OpenForms
                                       If dialog IsNot form AndAlso dialog.AcceptButton IsNot Nothing Then
                                           ' Stopping before the click keeps later ticks from
                                           ' pressing the accept button of a form opened
                                           ' afterwards.
                                           timer.Stop()
                                           dialog.AcceptButton.PerformClick()
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
        form.tsmOpenDir.PerformClick()
        Return form
    End Function

    Private Shared Function Texts(nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode)().Select(Function(node) node.Text).ToArray()
    End Function

    <Fact>
    Public Sub StartsWithTheSavedFolderPreselected()
        ' Set before the form is built so the form has this value to preselect when it is shown.
        Global.RXDataEditor.My.Settings.DataDir = "/tmp/saved"
        Using form As New Global.RXDataEditor.RXDataEditor()
            form.Show()
            Assert.Equal("/tmp/saved", form.FolderBrowserDialog1.SelectedPath)
            Assert.Equal("就绪", form.lblProgress.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AboutOpensTheAboutWindow()
        Using form As New Global.RXDataEditor.RXDataEditor()
            form.Show()
            form.tsmAbout.PerformClick()
            ' The about window is found by its title among all open forms, and it must also be
            ' visible.
            Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(window) window.Text = "关于" AndAlso window.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub OpeningAFolderListsItsFilesEntriesAndMaps()
        Dim folder = MakeData("1", "3")
        Using form = OpenFolder(folder)
            ' The Maps node follows the data files. Only ids 1 and 3 exist, so its children skip
            ' 2.
            Assert.Equal({"Actors.rxdata", "Tilesets.rxdata", "Maps"}, Texts(form.tree.Nodes))
            Assert.Equal({"1: 阿尔西斯", "2: Basil"}, Texts(form.tree.Nodes(0).Nodes))
            Assert.Equal({"1: Map 1", "3: Map 3"}, Texts(form.tree.Nodes(2).Nodes))
            Assert.Equal(folder, form.lblDir.Text)
            Assert.Equal(folder, Global.RXDataEditor.My.Settings.DataDir)
            ' An edit is typed and never saved. The second folder is then opened into the same
            ' form.
            form.tree.SelectedNode = form.tree.Nodes(0).Nodes(0)
            form.txtEditor.Text = "unsaved"
            OpenFolder(MakeData("1"), form)
            ' Selecting another node first makes the reselection a real change. The editor then
            ' shows the new folder's actor note, not the unsaved text.
            form.tree.SelectedNode = form.tree.Nodes(0).Nodes(1)
            form.tree.SelectedNode = form.tree.Nodes(0).Nodes(0)
            Assert.Equal({"第一行", "第二行"}, form.txtEditor.Lines)
        End Using
    End Sub

    <Fact>
    Public Sub AFolderWithoutDataFilesOpensToAnEmptyMapsNode()
        Using form = OpenFolder(MakeData())
            ' The Maps node appears even when the folder has no data files or maps.
            Assert.Equal({"Maps"}, Texts(form.tree.Nodes))
            Assert.Empty(form.tree.Nodes(0).Nodes)
        End Using
    End Sub

    <Fact>
    Public Sub SelectingAnEntryOrAMapShowsItsNote()
        Using form = OpenFolder(MakeData("1"))
            form.tree.SelectedNode = form.tree.Nodes(0).Nodes(0)
            Assert.Equal({"第一行", "第二行"}, form.txtEditor.Lines)
            form.tree.SelectedNode = form.tree.Nodes(2).Nodes(0)
            Assert.Equal("map 1 note", form.txtEditor.Text)
            ' Nodes(1) is the Tilesets file node. Selecting it leaves the previous map note in the
            ' editor.
            form.tree.SelectedNode = form.tree.Nodes(1)
            Assert.Equal("map 1 note", form.txtEditor.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SavingWritesTheSelectedNotesAndKeepsAllElse()
        Dim folder = MakeData("1", "3")
        Dim actors = Path.Combine(folder, "Actors.rxdata"), tilesets = Path.Combine(folder, "Tilesets.rxdata")
        Dim map3 = Path.Combine(folder, "Map003.rxdata")
        Dim tilesetBytes = File.ReadAllBytes(tilesets), map3Bytes = File.ReadAllBytes(map3)
        Using form = OpenFolder(folder)
            ' Two nodes are edited before a single save, so switching selection must keep the
            ' first edit pending.
            form.tree.SelectedNode = form.tree.Nodes(0).Nodes(1)
            form.txtEditor.Text = "新的" & vbCrLf & "备注"
            form.tree.SelectedNode = form.tree.Nodes(2).Nodes(0)
            form.txtEditor.Text = "map note"
            form.tsmSaveAll.PerformClick()
            Assert.Equal("已保存", form.lblProgress.Text)
        End Using
        ' Read after the form is disposed. Actor 1 was never edited and keeps its two-line note,
        ' joined with CRLF.
        Assert.Equal("新的" & vbCrLf & "备注", Ruby("note", actors, "2"))
        Assert.Equal("第一行" & vbCrLf & "第二行", Ruby("note", actors, "1"))
        Assert.Equal("map note", Ruby("note", Path.Combine(folder, "Map001.rxdata")))
        ' Byte equality shows that files without edits come through the save unchanged.
        Assert.Equal(tilesetBytes, File.ReadAllBytes(tilesets))
        Assert.Equal(map3Bytes, File.ReadAllBytes(map3))
    End Sub

    <Fact>
    Public Sub OnlyAClearedNoteIsErased()
        Dim folder = MakeData("1")
        Dim actors = Path.Combine(folder, "Actors.rxdata")
        Using form = OpenFolder(folder)
            form.tree.SelectedNode = form.tree.Nodes(0).Nodes(0)
            ' Actor 1 is only cleared, so it saves as empty. Actor 2 is cleared and then typed
            ' into, so the typed text wins.
            form.btnClear.PerformClick()
            form.tree.SelectedNode = form.tree.Nodes(0).Nodes(1)
            form.btnClear.PerformClick()
            form.txtEditor.Text = "typed"
            form.tree.SelectedNode = form.tree.Nodes(2).Nodes(0)
            ' Emptying the text by hand does not erase: the map keeps its old note, because only
            ' the clear button erases a note.
            form.txtEditor.Text = ""
            form.tsmSaveAll.PerformClick()
        End Using
        Assert.Equal("", Ruby("note", actors, "1"))
        Assert.Equal("typed", Ruby("note", actors, "2"))
        Assert.Equal("map 1 note", Ruby("note", Path.Combine(folder, "Map001.rxdata")))
    End Sub

    <Fact>
    Public Sub TheTreeMenuExpandsAndCollapsesEveryNode()
        Using form = OpenFolder(MakeData("1"))
            form.expand.PerformClick()
            ' Only top-level nodes are checked, for both expanding and collapsing.
            Assert.All(form.tree.Nodes.Cast(Of TreeNode)(), Sub(node) Assert.True(node.IsExpanded))
            form.collapse.PerformClick()
            Assert.All(form.tree.Nodes.Cast(Of TreeNode)(), Sub(node) Assert.False(node.IsExpanded))
        End Using
    End Sub

    <Fact>
    Public Sub AMapAfterAGapShowsAndSavesItsOwnNote()
        Dim folder = MakeData("1", "3")
        Using form = OpenFolder(folder)
            ' Map 3 is the second child. If maps were looked up by position as if it were id 2,
            ' the wrong note would show or be saved, and map 1 must stay unchanged.
            form.tree.SelectedNode = form.tree.Nodes(2).Nodes(1)
            Assert.Equal("map 3 note", form.txtEditor.Text)
            form.txtEditor.Text = "new map 3 note"
            form.tsmSaveAll.PerformClick()
        End Using
        Assert.Equal("new map 3 note", Ruby("note", Path.Combine(folder, "Map003.rxdata")))
        Assert.Equal("map 1 note", Ruby("note", Path.Combine(folder, "Map001.rxdata")))
    End Sub
End Class
