' Edits the note text of entries stored in .rxdata files by calling a Ruby script through an
' IronRuby engine. Opening a folder loads the database files and MapNNN files into one Ruby RXData
' object. It then builds a tree with one node per entry and caches each note in per-file string
' arrays. Selection events move text between the editor and that cache, and flag arrays record
' which entries were viewed or cleared. Saving pushes viewed notes back through Ruby and has it
' write the files.
Imports System.IO

Public Class RXDataEditor
    Dim engine As Microsoft.Scripting.Hosting.ScriptEngine = IronRuby.Ruby.CreateEngine
    ''' <summary>
    ''' Database files looked for in the chosen folder; each one present becomes a top-level node
    ''' whose Name is the key into the three hashtables.
    ''' </summary>
    Dim filenames() As String = {"Actors", "Animations", "Armors", "Classes", "Enemies", "Items", "Skills", "States", "Tilesets", "Troops", "Weapons"}
    Dim currentPath As String
    ''' <summary>
    ''' The key is a file name or "Maps", and the value is a String array with one slot per child
    ''' node, where the slot is the node's Index. It holds note text in the editor's CRLF form.
    ''' </summary>
    Dim tempNotes As New System.Collections.Hashtable
    ''' <summary>
    ''' Same keys and slots; True marks an entry the user emptied with Clear, so SaveAll writes an
    ''' empty note instead of skipping it.
    ''' </summary>
    Dim clearedFlags As New System.Collections.Hashtable
    ''' <summary>
    ''' Same keys and slots; SaveAll only touches entries marked here, and AfterSelect marks an
    ''' entry when it is selected.
    ''' </summary>
    Dim viewedFlags As New System.Collections.Hashtable
    Dim scriptScope = engine.ExecuteFile("Rb\rxdata.rb")
    Dim klass As IronRuby.Builtins.RubyClass = engine.Runtime.Globals.GetVariable("RXData")
    ''' <summary>
    ''' This single RXData object holds all loaded data, and every ExecuteRuby call, load or save
    ''' goes through it.
    ''' </summary>
    Dim instance As IronRuby.Builtins.RubyObject = engine.Operations.CreateInstance(klass)
    Private Sub Test()
        Dim klass As IronRuby.Builtins.RubyClass = engine.Runtime.Globals.GetVariable("Reader")
        Dim instance As IronRuby.Builtins.RubyObject = engine.Operations.CreateInstance(klass)
        Dim output1 = engine.Operations.InvokeMember(instance, "get_it")
        Dim args(1) As String
        args(0) = "参数1"
        args(1) = "Argument 2"
        Dim output2 As IronRuby.Builtins.RubyArray
        output2 = engine.Operations.InvokeMember(instance, "get_it", args)
        MsgBox(output2(0))
    End Sub
    ''' <summary>
    ''' Shows the cached text if there is any, otherwise the note read through Ruby, unless the
    ''' entry was cleared. A file node has no parent, so reading Parent.Name throws and the catch
    ''' leaves the editor unchanged.
    ''' </summary>
    Private Sub tree_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        Try
            Dim index = tree.SelectedNode.Parent.Name
            ' An entry whose note cannot be read shows no text, so the previous entry's text is not
            ' cached and saved under it.
            txtEditor.Text = ""
            ' Child nodes start at Index 0, but Ruby entries are read from position 1; e.g. the
            ' third actor node (Index 2) reads entry 3.
            Dim subindex = tree.SelectedNode.Index + 1
            Dim notes = tempNotes(index)
            Dim note = notes(tree.SelectedNode.Index)
            Dim clFlagArr = clearedFlags(index)
            Dim clFlag = clFlagArr(tree.SelectedNode.Index)
            Dim viewedFlagArr = viewedFlags(index)
            ' Marks the entry so SaveAll considers it, even if its text is never changed.
            viewedFlagArr(tree.SelectedNode.Index) = True
            ' An unfilled slot is Nothing, which VB compares equal to "", so it also takes this
            ' branch.
            If note = "" Then
                If clFlag = False Then
                    Dim result = ""
                    If index = "Maps" Then
                        ' A map node's Name is its file name, MapNNN, whose number may follow a gap.
                        result = Me.ExecuteRuby("get_map_data", tree.SelectedNode.Name, "note")
                    Else
                        result = Me.ExecuteRuby("get_data", index, subindex, "note")
                    End If
                    ' Ruby returns line breaks as the literal text \r\n; they become real CRLF for
                    ' the TextBox, and SaveAll reverses this.
                    txtEditor.Text = Replace(result, "\r\n", vbCrLf)
                Else
                    txtEditor.Text = ""
                End If
            Else
                txtEditor.Text = note
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs while SelectedNode is still the node being left, so the text is cached under that
    ''' entry. Only non-empty text is stored, and storing it resets the cleared flag; emptying is
    ''' recorded by btnClear_Click instead.
    ''' </summary>
    Private Sub tree_BeforeSelect(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tree.BeforeSelect
        Try
            If txtEditor.Text <> "" Then

                Dim notes = tempNotes(tree.SelectedNode.Parent.Name)
                notes(tree.SelectedNode.Index) = txtEditor.Text

                Dim clearedFlagArr = clearedFlags(tree.SelectedNode.Parent.Name)
                clearedFlagArr(tree.SelectedNode.Index) = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub LoadRxdataFiles(ByVal path As String)
        ' Hashtable.Add throws on a duplicate key, so every map is emptied before a folder is
        ' reloaded. LoadMaps relies on this clearing, so it must run after this method.
        ' Mono keeps a removed node selected, and BeforeSelect would then cache the editor text
        ' under the same slot of the new folder, so the selection is dropped first.
        tree.SelectedNode = Nothing
        tree.Nodes.Clear()
        tempNotes.Clear()
        clearedFlags.Clear()
        viewedFlags.Clear()
        Me.ExecuteRuby("setup", path)
        Dim notesLength As Short
        Dim notes() As String
        Dim clearedFlagA(), viewedFlagA() As Boolean
        For index = 0 To filenames.Length - 1
            Dim filename = filenames(index)
            If File.Exists(path & "\" & filename & ".rxdata") Then
                Me.ExecuteRuby("load_file", filename)
                tree.Nodes.Add(filename, filename & ".rxdata")
                'add temp note array
                notesLength = Me.ExecuteRuby("get_array_length", filename)
                ' VB sizes arrays by upper bound, so a length of 9 (position 0 plus entries 1 to
                ' 8) gives slots 0 to 9, and entry i goes in slot i-1, matching its node's Index.
                notes = New String(notesLength) {}
                tempNotes.Add(filename, notes)
                clearedFlagA = New Boolean(notesLength) {}
                clearedFlags.Add(filename, clearedFlagA)
                viewedFlagA = New Boolean(notesLength) {}
                viewedFlags.Add(filename, viewedFlagA)
                ' Position 0 is skipped.
                For i = 1 To notesLength - 1
                    Dim name = Me.ExecuteRuby("get_data", filename, i, "name")
                    ' The child's Name repeats the file name; the handlers key the hashtables by
                    ' Parent.Name.
                    tree.Nodes(tree.Nodes.Count - 1).Nodes.Add(filename, i & ": " & name)
                    notes(i - 1) = Replace(Me.ExecuteRuby("get_data", filename, i, "note"), "\r\n", vbCrLf)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds the Maps node and one child for each MapNNN file that exists from 001 to 999. Each
    ''' child is titled with its name from MapInfos, and its note is cached in the slot of its node
    ''' index.
    ''' </summary>
    Private Sub LoadMaps(ByVal path As String)
        Dim notes() As String
        Dim clearedFlagA(), viewedFlagA() As Boolean
        tree.Nodes.Add("Maps", "Maps")
        If File.Exists(path & "\" & "MapInfos.rxdata") Then
            Me.ExecuteRuby("load_file", "MapInfos")
            ' There is one slot per map node, in the tree's order, for up to 999 maps. If
            ' MapInfos.rxdata is missing, no "Maps" key is added.
            notes = New String(999) {}
            tempNotes.Add("Maps", notes)
            clearedFlagA = New Boolean(999) {}
            clearedFlags.Add("Maps", clearedFlagA)
            viewedFlagA = New Boolean(999) {}
            viewedFlags.Add("Maps", viewedFlagA)
        End If
        Dim filename As String, name As Object
        For mapNumber = 1 To 999
            filename = "Map" & String.Format("{0:D3}", mapNumber)
            If File.Exists(path & "\" & filename & ".rxdata") Then
                Me.ExecuteRuby("load_file", filename)
                name = Me.ExecuteRuby("get_data", "MapInfos", mapNumber, "name")
                ' If only Map001 and Map003 exist, they get node Index 0 and 1; Map003's note
                ' lands in slot 1, while its title uses MapInfos entry 3.
                tree.Nodes(tree.Nodes.Count - 1).Nodes.Add(filename, mapNumber & ": " & name)
                tempNotes("Maps")(tree.Nodes(tree.Nodes.Count - 1).Nodes.Count - 1) = Replace(Me.ExecuteRuby("get_map_data", filename, "note"), "\r\n", vbCrLf)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Steps the progress bar once per hashtable key and once per written file, and re-enables the
    ''' controls tsmSaveAll_Click disabled.
    ''' </summary>
    Private Sub SaveAll()
        Dim index, note As Object
        Dim cleared As Object
        For Each index In tempNotes.Keys
            lblProgress.Text = "正在保存 " & index & "..."
            ' Arrays have one slot more than their entries, or 1000 for Maps; those extra slots
            ' are never viewed, so they are skipped.
            For i = 0 To tempNotes(index).length - 1
                If viewedFlags(index)(i) <> True Then Continue For
                note = tempNotes(index)(i)
                cleared = clearedFlags(index)(i)
                ' Turns CRLF back into the literal \r\n text the Ruby side uses.
                note = Replace(note, vbCrLf, "\r\n")
                If (Not note = "") And (Not note = Nothing) Then
                    If index = "Maps" Then
                        ' Map slots match nodes by position, and the node Name is the MapNNN file
                        ' to update.
                        Dim fname = tree.Nodes("Maps").Nodes(i).Name
                        Me.ExecuteRuby("save_map_note", fname, note)
                    Else
                        ' Slot i belongs to Ruby entry i+1.
                        Me.ExecuteRuby("save_note", index, i + 1, note)
                    End If
                End If
                ' An empty note is written only when Clear marked it; a viewed, empty,
                ' never-cleared entry keeps whatever the file holds.
                If note = "" And cleared = True Then
                    If index = "Maps" Then
                        Dim fname = tree.Nodes("Maps").Nodes(i).Name
                        Me.ExecuteRuby("save_map_note", fname, "")
                    Else
                        Me.ExecuteRuby("save_note", index, i + 1, "")
                    End If
                End If
            Next
            pbrProgress.PerformStep()
        Next
        pbrProgress.Value = 0
        For Each filename In filenames
            If File.Exists(currentPath & "\" & filename & ".rxdata") Then
                lblProgress.Text = "正在写入 " & filename & ".rxdata..."
                Me.ExecuteRuby("save_rxdata", filename)
                pbrProgress.PerformStep()
            End If
        Next
        lblProgress.Text = "正在写入 Maps..."
        Me.ExecuteRuby("save_map_rxdata")
        lblProgress.Text = "已保存"
        pbrProgress.Value = 100
        tsmOpenDir.Enabled = True
        tsmSaveAll.Enabled = True
        btnClear.Enabled = True
    End Sub
    ''' <summary>
    ''' Passes the arguments through as an array and returns the Ruby result late-bound as Object.
    ''' </summary>
    Private Function ExecuteRuby(ByVal method As String, ByVal ParamArray args() As Object)
        Return engine.Operations.InvokeMember(instance, method, args)
    End Function

    Private Sub collapse_Click(sender As Object, e As EventArgs) Handles collapse.Click
        tree.CollapseAll()
    End Sub

    Private Sub expand_Click(sender As Object, e As EventArgs) Handles expand.Click
        tree.ExpandAll()
    End Sub


    ''' <summary>
    ''' Choosing the folder already open returns early, so cached edits are kept and not reloaded.
    ''' Otherwise the folder is loaded and stored in settings for the next start.
    ''' </summary>
    Private Sub tsmOpenDir_Click(sender As Object, e As EventArgs) Handles tsmOpenDir.Click
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            If FolderBrowserDialog1.SelectedPath = currentPath Then Exit Sub
            currentPath = FolderBrowserDialog1.SelectedPath
            LoadRxdataFiles(currentPath)
            LoadMaps(currentPath)
            lblDir.Text = currentPath
            My.Settings.DataDir = currentPath
            My.Settings.Save()
            tsmSaveAll.Enabled = True
            btnClear.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Controls stay disabled until SaveAll finishes. The current entry's text is committed first,
    ''' because BeforeSelect caches only on leaving a node; with no child selected, the catch skips
    ''' this.
    ''' </summary>
    Private Sub tsmSaveAll_Click(sender As Object, e As EventArgs) Handles tsmSaveAll.Click
        tsmOpenDir.Enabled = False
        tsmSaveAll.Enabled = False
        btnClear.Enabled = False
        pbrProgress.Value = 0
        Try
            tempNotes(tree.SelectedNode.Parent.Name)(tree.SelectedNode.Index) = txtEditor.Text
        Catch ex As Exception

        End Try
        SaveAll()

    End Sub

    ''' <summary>
    ''' Stores an empty note and marks it cleared so SaveAll writes it; BeforeSelect will not
    ''' overwrite it, because it ignores empty text.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Try
            txtEditor.Text = ""
            tempNotes(tree.SelectedNode.Parent.Name)(tree.SelectedNode.Index) = txtEditor.Text
            clearedFlags(tree.SelectedNode.Parent.Name)(tree.SelectedNode.Index) = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub tsmAbout_Click(sender As Object, e As EventArgs) Handles tsmAbout.Click
        AboutForm.Show()
    End Sub

    Private Sub RXDataEditor_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Opens the folder dialog at the folder last stored by tsmOpenDir_Click.
        FolderBrowserDialog1.SelectedPath = My.Settings.DataDir
    End Sub
End Class
