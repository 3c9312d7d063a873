''' <summary>
''' Shows a loaded device data file as a tree of families, parts and scripts, and lets the user edit
''' the selected record in a property grid. Each tree node carries a link to its record object, so
''' selecting a node hands that object to the grid, and grid edits land directly in the in-memory
''' lists of the shared DataFileAccess field. Save and Save As write those lists back out. Duplicate
''' and Remove keep the tree and the three lists in step and then call UpdateCounts. Opening a file,
''' by dialog, recent-files menu or XML import, replaces the field and rebuilds the whole tree,
''' while a four-slot recent-files list is kept in application settings.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Starts as an empty instance so Form1_load can read its FileName and build a tree before any
    ''' file is opened. The open, recent-file and import handlers replace it with a new instance.
    ''' </summary>
    Private pickitDataFile As New DataFileAccess
    Private DuplicateItemContextMenu As ContextMenuStrip

    Private Sub tvStructBrowser_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvStructBrowser.AfterSelect
        Dim LinkedNode As LeafInfoNode
        ' Every node PopulateTreeNodes adds is a LeafInfoNode, so assigning SelectedNode to this
        ' variable works.
        LinkedNode = tvStructBrowser.SelectedNode
        ' Category nodes link Nothing, so selecting one leaves the grid empty.
        pgStructProperties.SelectedObject = LinkedNode.LinkObj
    End Sub
    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        MsgBox("PK2DeviceFile Editor v" & My.Application.Info.Version.ToString & vbCrLf & vbCrLf & _
               "Author: author@mail.example" & vbCrLf & vbCrLf & _
               "Some source code taken from Microchip's PK2CMD" & vbCrLf & _
               "(please see copyright notice)" & vbCrLf & vbCrLf & _
               "Note: this is my first VB.NET app ever, so if it's not up " & vbCrLf & _
               "to your standards, I'm really not concerned." & vbCrLf & vbCrLf & _
               "Disclaimer: This software is provided ""AS IS"". I will not take" & vbCrLf & _
               "any responsibilty for any damage caused by this software. If you" & vbCrLf & _
               "choose to use this program, you do so at your own risk." & vbCrLf)
    End Sub
    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        MsgBox("Some usage info: " & vbCrLf & _
               "Menus:" & vbCrLf & _
               "     Open - loads and decodes file" & vbCrLf & _
               "     Save - overwrites the loaded file with the data in memory" & vbCrLf & _
               "     Save As - writes the data in memory to a file of your choosing" & vbCrLf & vbCrLf & _
               "Right click on the leaf node for a popup menu to:" & vbCrLf & _
               "     Duplicate - make an identical copy of the selected family/part/script" & vbCrLf & _
               "     Remove - delete the selected family/part/script" & vbCrLf & vbCrLf & _
               "Number formats" & vbCrLf & _
               " - where a field is displayed as hex (dec), you can enter" & vbCrLf & _
               "     Hex: e.g. 0xfa44 or &hfa44 or fa44h" & vbCrLf & _
               "     Binary: e.g. 0b11110010 or %11110010" & vbCrLf & _
               "     Decimal: e.g. 1443" & vbCrLf & _
               " - where a field is displayed as decimal, you can enter" & vbCrLf & _
               "     Hex: e.g. 0xfa44 or &hfa44" & vbCrLf & _
               "     Decimal: e.g. 1443" & vbCrLf & _
               "")
    End Sub

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        Dim status As DialogResult
        With dlgOpenFile
            .Filter = "PK2 Data Files (*.dat)|*.dat|All Files (*.*)|*.*"
        End With
        status = dlgOpenFile.ShowDialog
        If status = Windows.Forms.DialogResult.OK Then
            ' A fresh instance is created before reading so that no lists from the previously
            ' loaded file carry over.
            pickitDataFile = New DataFileAccess
            pickitDataFile.ReadDeviceFile(dlgOpenFile.FileName)
            Text = My.Application.Info.Title & " - " & pickitDataFile.FileName
            ' The tree must be rebuilt after the read, because its nodes link to the objects the
            ' read just created.
            PopulateTreeNodes()
            ' Puts this path at the top of the recent-files list, moving it there if it is already
            ' listed.
            InsertRecentFile(dlgOpenFile.FileName)
        End If
    End Sub
    Private Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        Dim status As DialogResult
        ' Both a missing and a zero-length FileData buffer count as no file loaded. The Nothing
        ' test must come first because reading Length on Nothing would throw.
        If pickitDataFile.FileData Is Nothing Then
            MsgBox("File is not loaded")
        Else
            If pickitDataFile.FileData.Length <= 0 Then
                MsgBox("File is not loaded")
            Else
                With dlgSaveFile
                    .Filter = "PK2 Data Files (*.dat)|*.dat|All Files (*.*)|*.*"
                End With

                status = dlgSaveFile.ShowDialog
                If status = Windows.Forms.DialogResult.OK Then
                    pickitDataFile.WriteDeviceFile(dlgSaveFile.FileName)
                    ' FileName changes only after the write has returned, so a write that throws
                    ' leaves the old name in place. A later Save then targets the new path.
                    pickitDataFile.FileName = dlgSaveFile.FileName
                    Text = My.Application.Info.Title & " - " & pickitDataFile.FileName
                    InsertRecentFile(dlgSaveFile.FileName)
                End If
            End If
        End If
    End Sub
    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        ' Writes to whichever path was last read or saved as.
        pickitDataFile.WriteDeviceFile(pickitDataFile.FileName)
    End Sub
    ''' <summary>
    ''' Rebuilds the whole tree from the current data: an info root, then three category roots whose
    ''' children each link to one record. Families and scripts keep their list order, while parts
    ''' are placed alphabetically through SortedInsertNode. Roots have no parent, and the edit,
    ''' duplicate, remove and context-menu code relies on that to leave them alone.
    ''' </summary>
    Public Sub PopulateTreeNodes()
        Dim tmpNode As LeafInfoNode
        Dim ParentNode As LeafInfoNode
        Dim devFam As DataFileAccess.DeviceFamilyParams
        Dim partDetails As DataFileAccess.DevicePartParams
        Dim deviceScripts As DataFileAccess.DeviceScripts
        tvStructBrowser.Nodes.Clear()
        'Add the DataFileInfo node
        tvStructBrowser.Nodes.Add(New LeafInfoNode("Data File Info", pickitDataFile.Info))
        ' After a rebuild the grid shows the file info, even though no tree node is selected yet.
        pgStructProperties.SelectedObject = pickitDataFile.Info
        'Add families list
        ParentNode = New LeafInfoNode("Device Families", Nothing)
        For Each devFam In pickitDataFile.Families
            tmpNode = New LeafInfoNode(devFam.FamilyName, devFam)
            ParentNode.Nodes.Add(tmpNode)
        Next
        tvStructBrowser.Nodes.Add(ParentNode)

        ParentNode = New LeafInfoNode("Parts List", Nothing)
        For Each partDetails In pickitDataFile.PartsList
            SortedInsertNode(ParentNode.Nodes, New LeafInfoNode(partDetails.PartName, partDetails))
        Next
        tvStructBrowser.Nodes.Add(ParentNode)

        ParentNode = New LeafInfoNode("Scripts", Nothing)
        For Each deviceScripts In pickitDataFile.Scripts
            tmpNode = New LeafInfoNode(deviceScripts.ScriptName, deviceScripts)
            ParentNode.Nodes.Add(tmpNode)
        Next
        tvStructBrowser.Nodes.Add(ParentNode)
    End Sub

    ''' <summary>
    ''' When a grid edit changes a record's display text, the node caption is updated to match. For
    ''' a part, the node is also removed and re-added at its sorted position, then reselected. Only
    ''' when the text is unchanged and the record is a script is UpdateScriptLength asked to
    ''' recompute, and the grid is refreshed if it reports a change, so the derived length becomes
    ''' visible.
    ''' </summary>
    Private Sub pgStructProperties_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles pgStructProperties.PropertyValueChanged
        Dim LinkedNode As LeafInfoNode
        LinkedNode = tvStructBrowser.SelectedNode
        If LinkedNode Is Nothing Then
            'nop
        Else
            ' Root nodes (info and categories) are not records and are skipped.
            If LinkedNode.Parent Is Nothing Then
            Else
                If LinkedNode.LinkObj Is Nothing Then
                    'nop, there is no link obj
                Else
                    ' The record type is not known here, so GetText is resolved at run time on
                    ' whichever record the node links.
                    If LinkedNode.Text <> LinkedNode.LinkObj.gettext Then
                        LinkedNode.Text = LinkedNode.LinkObj.GetText
                        If LinkedNode.LinkObj.GetType Is GetType(DataFileAccess.DevicePartParams) Then
                            Dim ParentNode As LeafInfoNode
                            Dim obj As Object
                            Dim tmpNode As LeafInfoNode
                            ParentNode = LinkedNode.Parent
                            obj = LinkedNode.LinkObj
                            ' The new node links the same record object, so the parts list is
                            ' untouched and only the tree position changes.
                            tmpNode = New LeafInfoNode(obj.gettext, obj)
                            ParentNode.Nodes.Remove(LinkedNode)
                            SortedInsertNode(ParentNode.Nodes, tmpNode)
                            ' Selecting the new node raises AfterSelect, which points the grid at
                            ' the same record again.
                            tvStructBrowser.SelectedNode = tmpNode
                            tvStructBrowser.Focus()
                        End If

                    Else
                        If LinkedNode.LinkObj.GetType Is GetType(DataFileAccess.DeviceScripts) Then
                            If CType(LinkedNode.LinkObj, DataFileAccess.DeviceScripts).UpdateScriptLength Then
                                pgStructProperties.Refresh()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The selected node is cloned, and its link is replaced with the object ObjectCopy returns;
    ''' that object is what gets added to the matching list. Root nodes are ignored.
    ''' </summary>
    Private Sub cmsDuplicateRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsDuplicateRecord.Click
        Dim LinkedNode As LeafInfoNode
        Dim tmpNode As LeafInfoNode
        LinkedNode = tvStructBrowser.SelectedNode
        If LinkedNode Is Nothing Then
            'nop
        Else
            If LinkedNode.Parent Is Nothing Then
            Else
                tmpNode = CType(LinkedNode.Clone, LeafInfoNode)
                tmpNode.LinkObj = ObjectCopy(LinkedNode.LinkObj)
                If LinkedNode.LinkObj.GetType Is GetType(DataFileAccess.DeviceFamilyParams) Then
                    pickitDataFile.Families.Add(tmpNode.LinkObj)
                    ' The copy is appended at the end of its list but placed in the tree just
                    ' above the original, at the original's index. For families and scripts, tree
                    ' order and list order therefore differ for the copy.
                    LinkedNode.Parent.Nodes.Insert(LinkedNode.Index, tmpNode)
                Else
                    If LinkedNode.LinkObj.GetType Is GetType(DataFileAccess.DevicePartParams) Then
                        pickitDataFile.PartsList.Add(tmpNode.LinkObj)
                        ' Parts go to their sorted place instead, matching how PopulateTreeNodes
                        ' orders them.
                        SortedInsertNode(LinkedNode.Parent.Nodes, tmpNode)

                    Else
                        If LinkedNode.LinkObj.GetType Is GetType(DataFileAccess.DeviceScripts) Then
                            pickitDataFile.Scripts.Add(tmpNode.LinkObj)
                            LinkedNode.Parent.Nodes.Insert(LinkedNode.Index, tmpNode)
                        End If
                    End If
                End If
                ' Runs after any duplicate, including when the linked type matched none of the
                ' three branches and nothing was added.
                pickitDataFile.UpdateCounts()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs for every mouse button. A right-click first selects the node under the pointer, so
    ''' Duplicate and Remove act on the clicked node. Then, for any click, the context menu is
    ''' attached only when a non-root node is selected, so the info and category nodes get no menu.
    ''' </summary>
    Private Sub tvStructBrowser_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvStructBrowser.MouseDown
        Dim LinkedNode As LeafInfoNode
        If e.Button = Windows.Forms.MouseButtons.Right Then
            LinkedNode = tvStructBrowser.GetNodeAt(e.Location)
            If LinkedNode Is Nothing Then
                'nop
            Else
                tvStructBrowser.SelectedNode = LinkedNode
            End If
        End If

        If tvStructBrowser.SelectedNode Is Nothing Then
            tvStructBrowser.ContextMenuStrip = Nothing
        Else
            If tvStructBrowser.SelectedNode.Parent Is Nothing Then
                tvStructBrowser.ContextMenuStrip = Nothing
            Else
                tvStructBrowser.ContextMenuStrip = ContextStripDuplicateRecord
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes the selected record from its list by reference, then removes its node and updates
    ''' the counts. An unknown record type returns before the tree is touched. LoadBefore and
    ''' DisplayAfter check that the parts count has not moved by more than one.
    ''' </summary>
    Private Sub cmsRemoveRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRemoveRecord.Click
        Dim LinkedNode As LeafInfoNode

        LinkedNode = tvStructBrowser.SelectedNode

        If LinkedNode Is Nothing Then
            'nop
        Else
            If LinkedNode.Parent Is Nothing Then
                'nop
            Else
                ' Records the parts count before anything is removed, for DisplayAfter to compare
                ' against.
                LoadBefore()
                If LinkedNode.LinkObj.GetType Is GetType(DataFileAccess.DeviceFamilyParams) Then
                    pickitDataFile.Families.Remove(LinkedNode.LinkObj)
                Else
                    If LinkedNode.LinkObj.GetType Is GetType(DataFileAccess.DevicePartParams) Then
                        pickitDataFile.PartsList.Remove(LinkedNode.LinkObj)
                    Else
                        If LinkedNode.LinkObj.GetType Is GetType(DataFileAccess.DeviceScripts) Then
                            pickitDataFile.Scripts.Remove(LinkedNode.LinkObj)
                        Else
                            MsgBox("Unknown type")
                            Return
                        End If
                    End If
                End If
                DisplayAfter()
                ' The node is removed only after its record has left the list; before this line
                ' the node's Parent is still needed to reach the collection.
                LinkedNode.Parent.Nodes.Remove(LinkedNode)
                DisplayAfter()
                pickitDataFile.UpdateCounts()
                DisplayAfter()
            End If
        End If
    End Sub

    ''' <summary>
    ''' On startup, pads and shows the recent-files menu, then builds a tree from the empty initial
    ''' instance.
    ''' </summary>
    Public Sub Form1_load() Handles MyBase.Load
        ' An empty name only pads the list to four entries and refreshes the menu.
        InsertRecentFile("")
        Me.Text = My.Application.Info.Title & " - " & pickitDataFile.FileName
        PopulateTreeNodes()
    End Sub

    ''' <summary>
    ''' Keeps RecentFiles at four entries, most recent first, and matches names ignoring case.
    ''' Example: with a, b, c, d listed, opening C gives C, a, b, d, and the stored spelling becomes
    ''' the new one. Opening e gives e, a, b, c, d after the Insert, and RemoveAt(4) then drops d.
    ''' </summary>
    Public Sub InsertRecentFile(ByVal FileName As String)
        Dim temp As Short
        With My.Settings.RecentFiles
            'loop adding strings until there are 4, pads to 4
            For temp = .Count To 3
                .Add("")
            Next
            If FileName.Length > 0 Then
                For temp = 0 To .Count - 1
                    If UCase$(.Item(temp)) = UCase$(FileName) Then
                        ' Returning right after changing the collection means the loop never
                        ' continues over the altered list.
                        .RemoveAt(temp)
                        .Insert(0, FileName)
                        UpdateRecentFilesMenu()
                        Return
                    End If
                Next
                .Insert(0, FileName)
                ' The padding above guarantees at least five entries after the Insert, so index 4
                ' exists.
                .RemoveAt(4)
            End If
        End With
        UpdateRecentFilesMenu()
    End Sub

    ''' <summary>
    ''' Reads slots 0 to 3, which InsertRecentFile always pads into existence first. Empty slots are
    ''' disabled, so they raise no Click.
    ''' </summary>
    Public Sub UpdateRecentFilesMenu()
        mnuRecent1.Text = "&1. " & My.Settings.RecentFiles(0)
        mnuRecent2.Text = "&2. " & My.Settings.RecentFiles(1)
        mnuRecent3.Text = "&3. " & My.Settings.RecentFiles(2)
        mnuRecent4.Text = "&4. " & My.Settings.RecentFiles(3)

        mnuRecent1.Enabled = My.Settings.RecentFiles(0).Length > 0
        mnuRecent2.Enabled = My.Settings.RecentFiles(1).Length > 0
        mnuRecent3.Enabled = My.Settings.RecentFiles(2).Length > 0
        mnuRecent4.Enabled = My.Settings.RecentFiles(3).Length > 0
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuRecent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRecent1.Click, mnuRecent2.Click, mnuRecent3.Click, mnuRecent4.Click
        ' The caption always holds at least its four-character prefix, so this test passes even
        ' for an empty slot. Empty slots are kept from being clicked by being disabled.
        If sender.text.length > 0 Then
            pickitDataFile = New DataFileAccess
            ' Mid$ from position 5 strips the "&n. " prefix that UpdateRecentFilesMenu adds, so
            ' "&2. C:\x.dat" yields "C:\x.dat".
            pickitDataFile.ReadDeviceFile(Mid$(sender.text, 5))
            Text = My.Application.Info.Title & " - " & pickitDataFile.FileName
            PopulateTreeNodes()
            InsertRecentFile(Mid$(sender.text, 5))
        End If
    End Sub

    Private Sub mnuCopyrightNotice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyrightNotice.Click
        MsgBox("This program contains functions derived from the PK2CMD source code, namely" & vbCrLf & _
               "the functions ReadDeviceFile() and ReadString(); and the DeviceFile structures." & vbCr & vbCrLf & _
               "                              Software License Agreement" & vbCrLf & vbCrLf & _
               "Copyright (c) 2005-2009, Microchip Technology Inc. All rights reserved." & vbCrLf & vbCrLf & _
               "You may use, copy, modify and distribute the Software for use with Microchip" & vbCrLf & _
               "products only.  If you distribute the Software or its derivatives, the" & vbCrLf & _
               "Software must have this entire copyright and disclaimer notice prominently" & vbCrLf & _
               "posted in a location where end users will see it (e.g., installation program," & vbCrLf & _
               "program headers, About Box, etc.).  To the maximum extent permitted by law," & vbCrLf & _
               "this Software is distributed ""AS IS"" and WITHOUT ANY WARRANTY INCLUDING BUT" & vbCrLf & _
               "NOT LIMITED TO ANY IMPLIED WARRANTY OF MERCHANTABILITY, FITNESS FOR" & vbCrLf & _
               "PARTICULAR PURPOSE, or NON-INFRINGEMENT. IN NO EVENT WILL MICROCHIP OR ITS" & vbCrLf & _
               "LICENSORS BE LIABLE FOR ANY INCIDENTAL, SPECIAL, INDIRECT OR CONSEQUENTIAL" & vbCrLf & _
               "DAMAGES OF ANY KIND ARISING FROM OR RELATED TO THE USE, MODIFICATION OR" & vbCrLf & _
               "DISTRIBUTION OF THIS SOFTWARE OR ITS DERIVATIVES." & vbCrLf)


    End Sub

    ''' <summary>
    ''' Scans linearly and inserts the node before the first existing node whose upper-cased text
    ''' compares greater. Otherwise it appends the node, so a name equal to an existing one goes
    ''' after it. Example: with ABC and PIC16 present, PIC12 goes before PIC16, and ZZ goes at the
    ''' end. Returning straight after Insert avoids carrying on the For Each over a changed
    ''' collection.
    ''' </summary>
    Public Sub SortedInsertNode(ByVal NodeCollection As TreeNodeCollection, ByVal NewNode As TreeNode)
        Dim tmpNode As TreeNode
        For Each tmpNode In NodeCollection
            If UCase$(NewNode.Text) < UCase$(tmpNode.Text) Then
                NodeCollection.Insert(tmpNode.Index, NewNode)
                Return
            End If
        Next
        NodeCollection.Add(NewNode)
    End Sub
    ''' <summary>
    ''' Shared by LoadBefore and DisplayAfter; these two hold the parts count before and after a
    ''' removal.
    ''' </summary>
    Private cBefore As Short
    Private cAfter As Short
    Private Sub LoadBefore()
        cBefore = pickitDataFile.PartsList.Count
    End Sub
    Private Sub DisplayAfter()
        cAfter = pickitDataFile.PartsList.Count
        ' Removing one part legitimately changes the count by one, so only a larger difference
        ' triggers the warning.
        If Math.Abs(cBefore - cAfter) > 1 Then
            MsgBox("Form1.vb: Something weird has happened while playing with the collection." & vbCrLf & _
                   "StartCount = " & cBefore & ", count now = " & cAfter & vbCrLf & vbCrLf & _
                   "I suggest you close the file and start again")
        End If
    End Sub

    Private Sub PrintOutTheCollectionSizesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Families: " & pickitDataFile.Families.Count & vbCrLf & _
               "PartsList: " & pickitDataFile.PartsList.Count & vbCrLf & _
               "Scripts: " & pickitDataFile.Scripts.Count)
    End Sub

    ''' <summary>
    ''' Serializes the whole data object with XmlSerializer into memory, then writes it out as text
    ''' to the chosen file. Only a Nothing buffer is refused here, not an empty one.
    ''' </summary>
    Private Sub ExportDeviceFileToXMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportDeviceFileToXMLToolStripMenuItem.Click
        Dim mySerializer As System.Xml.Serialization.XmlSerializer
        Dim status As DialogResult
        If pickitDataFile.FileData Is Nothing Then
            MsgBox("File is not loaded")
            Return
        End If
        With dlgSaveFile
            .Filter = "XML Data Files (*.xml)|*.xml|All Files (*.*)|*.*"
        End With

        status = dlgSaveFile.ShowDialog
        If status = Windows.Forms.DialogResult.OK Then
            mySerializer = New System.Xml.Serialization.XmlSerializer(pickitDataFile.GetType)
            Dim myserStream As New System.IO.MemoryStream

            mySerializer.Serialize(myserStream, pickitDataFile)

            ' Serialize leaves the stream positioned at its end, so without rewinding, ReadToEnd
            ' would return an empty string.
            myserStream.Seek(0, IO.SeekOrigin.Begin)
            Dim sr As New System.IO.StreamReader(myserStream)


            System.IO.File.WriteAllText(dlgSaveFile.FileName, sr.ReadToEnd)
        End If
    End Sub

    ''' <summary>
    ''' Deserializes a whole data object from XML, replaces the current one and rebuilds the tree.
    ''' The window title and recent-files list are not changed.
    ''' </summary>
    Private Sub ImportDeviceFileFromXMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportDeviceFileFromXMLToolStripMenuItem.Click
        Dim mySerializer As System.Xml.Serialization.XmlSerializer
        Dim myFileStream As System.IO.FileStream
        Dim myData As DataFileAccess
        Dim status As DialogResult

        With dlgOpenFile
            .Filter = "XML Data Files (*.xml)|*.xml|All Files (*.*)|*.*"
        End With

        status = dlgOpenFile.ShowDialog
        If status = Windows.Forms.DialogResult.OK Then
            ' The serializer is built from the current instance's type, which is the type the
            ' result is cast to.
            mySerializer = New System.Xml.Serialization.XmlSerializer(pickitDataFile.GetType())

            myFileStream = New IO.FileStream(dlgOpenFile.FileName, IO.FileMode.Open, IO.FileAccess.Read)
            ' Call the Deserialize method and cast to the object type.
            Try
                myData = CType(mySerializer.Deserialize(myFileStream), DataFileAccess)
            Finally
                ' Finally closes the file even when Deserialize throws. That exception then
                ' propagates, and the current data is not replaced.
                myFileStream.Close()
            End Try

            pickitDataFile = myData

            PopulateTreeNodes()
        End If
    End Sub
End Class
