<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test a job, through Form1's own menu items on a copy of sample.dat. A file is opened the
''' way File > Recent Files opens it, since the file dialogs cannot be driven.
''' </summary>
Public Class FormTests
    Implements IDisposable
    ''' <summary>
    ''' The fixture next to the test assembly is only ever read; every test that writes works on a
    ''' copy in TempDir.
    ''' </summary>
    Private ReadOnly Fixture As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.dat")
    ''' <summary>
    ''' xUnit builds a new FormTests for each test, so each test gets its own random folder and its
    ''' own Form1.
    ''' </summary>
    Private ReadOnly TempDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly MainForm As New Form1

    Public Sub New()
        Directory.CreateDirectory(TempDir)
        ' Recent files live in the shared user settings, so they are cleared before each test; the
        ' recent-files test expects slots 3 and 4 to be empty.
        Global.PICkit2_DeviceFileEditor.My.MySettings.Default.RecentFiles.Clear()
        ' StartShowsTheEmptyTreeAndHeader checks the tree and grid straight after this, with no
        ' file opened.
        MainForm.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MainForm.Dispose()
        ' The recursive delete also removes the .copy file that the XML test writes beside its
        ' copy.
        Directory.Delete(TempDir, True)
    End Sub

    Private Function CopyFixture(Optional ByVal name As String = "sample.dat") As String
        Dim file As String = Path.Combine(TempDir, name)
        ' File.Copy without overwrite throws if the name already exists, so each name can be
        ' copied only once per test.
        IO.File.Copy(Fixture, file)
        Return file
    End Function

    Private Function OpenFixture() As String
        Dim file As String = CopyFixture()
        ' The newly inserted path takes the first recent slot, which is why clicking mnuRecent1
        ' opens it.
        MainForm.InsertRecentFile(file)
        MainForm.mnuRecent1.PerformClick()
        Return file
    End Function

    Private Function GroupNode(ByVal text As String) As TreeNode
        ' First throws if no top-level node has this text, so a misspelled group fails the test at
        ' once.
        Return MainForm.tvStructBrowser.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = text)
    End Function

    Private Function Names(ByVal group As String) As String()
        Return GroupNode(group).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    Private Function Header() As DataFileAccess.DeviceFileParams
        ' Node 0 is "Data File Info"; the header is read again on each call, so the counts reflect
        ' the latest action.
        Return CType(MainForm.tvStructBrowser.Nodes(0), LeafInfoNode).LinkObj
    End Function

    Private Function SelectNode(ByVal group As String, ByVal index As Integer) As LeafInfoNode
        ' Setting SelectedNode is what puts the node's record into the property grid, as the
        ' selection test checks.
        MainForm.tvStructBrowser.SelectedNode = GroupNode(group).Nodes(index)
        Return MainForm.tvStructBrowser.SelectedNode
    End Function

    Private Sub RemoveAll(ByVal group As String)
        ' The names only count the loop; index 0 is taken each time because a removal moves the
        ' remaining nodes up.
        For Each name As String In Names(group)
            SelectNode(group, 0)
            MainForm.cmsRemoveRecord.PerformClick()
        Next
    End Sub

    ' Sets a field through its converter, then raises the grid's PropertyValueChanged as an edit in
    ' the grid does.
    Private Sub EditField(ByVal record As Object, ByVal field As String, ByVal text As String)
        Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(record)(field)
        ' Going through the converter parses text such as "0xe8" just as the grid would.
        prop.SetValue(record, prop.Converter.ConvertFromString(text))
        RaiseValueChanged()
    End Sub

    Private Sub RaiseValueChanged()
        ' OnPropertyValueChanged is protected, so it is reached by reflection; both event
        ' arguments are Nothing, since the tests need only the event itself.
        GetType(PropertyGrid).GetMethod("OnPropertyValueChanged", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(MainForm.pgStructProperties, {New PropertyValueChangedEventArgs(Nothing, Nothing)})
    End Sub

    <Fact>
    Public Sub StartShowsTheEmptyTreeAndHeader()
        Assert.EndsWith(" - No File Loaded", MainForm.Text)
        ' Four group nodes in this order, before any file is opened.
        Assert.Equal({"Data File Info", "Device Families", "Parts List", "Scripts"},
                     MainForm.tvStructBrowser.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        ' The grid starts on the header record even with no file loaded.
        Assert.IsType(Of DataFileAccess.DeviceFileParams)(MainForm.pgStructProperties.SelectedObject)
    End Sub

    <Fact>
    Public Sub OpenShowsTheRecordsWithPartsSortedByName()
        Dim file As String = OpenFixture()
        Assert.EndsWith(" - " & file, MainForm.Text)
        ' Families and scripts keep file order, while parts are sorted: "PIC16F628A" precedes
        ' "PIC16F84A" because '6' comes before '8'.
        Assert.Equal({"Midrange/Standard", "Baseline"}, Names("Device Families"))
        Assert.Equal({"PIC12F508", "PIC16F628A", "PIC16F84A"}, Names("Parts List"))
        Assert.Equal({"Mr_ProgEntry", "Bl_ChipErase"}, Names("Scripts"))
        Assert.Equal("Sample device file", Header.VersionNotes)
        ' The & marks 1 as the menu item's access key.
        Assert.Equal("&1. " & file, MainForm.mnuRecent1.Text)
    End Sub

    <Fact>
    Public Sub SelectingANodeShowsItsRecordAndAGroupShowsNothing()
        OpenFixture()
        ' Index 1 of the sorted parts is PIC16F628A; its DeviceID 0x1060 shows as 4096 + 96 =
        ' 4192.
        Dim part As Object = SelectNode("Parts List", 1).LinkObj
        Assert.Same(part, MainForm.pgStructProperties.SelectedObject)
        Dim deviceID As PropertyDescriptor = TypeDescriptor.GetProperties(part)("DeviceID")
        Assert.Equal("0x00001060 (4192)", deviceID.Converter.ConvertToString(deviceID.GetValue(part)))
        ' Group nodes carry no record, so the grid is left empty.
        MainForm.tvStructBrowser.SelectedNode = GroupNode("Scripts")
        Assert.Null(MainForm.pgStructProperties.SelectedObject)
    End Sub

    <Fact>
    Public Sub EditingMovesARenamedPartAndUpdatesScriptLength()
        OpenFixture()
        Dim part As Object = SelectNode("Parts List", 2).LinkObj
        ' Index 2 is PIC16F84A. The renamed part moves to the front, so the sort ignores case:
        ' under an ordinal compare, lowercase 'p' would sort after every "PIC".
        EditField(part, "PartName", "pic10F200")
        Assert.Equal({"pic10F200", "PIC12F508", "PIC16F628A"}, Names("Parts List"))
        ' Selection follows the record to its new position.
        Assert.Same(part, CType(MainForm.tvStructBrowser.SelectedNode, LeafInfoNode).LinkObj)

        Dim script As DataFileAccess.DeviceScripts = SelectNode("Scripts", 0).LinkObj
        ' Word 9 becomes nonzero, so after the value-changed event the length runs to index 9 plus
        ' one, that is 10.
        script.Script(9) = New myUInt16Converter().ConvertFromString("0xe8")
        RaiseValueChanged()
        Assert.Equal(10, script.ScriptLength.value)

        ' A family is still renamed once every part is removed.
        RemoveAll("Parts List")
        ' With no parts left, renaming a family still updates its node text.
        EditField(SelectNode("Device Families", 0).LinkObj, "FamilyName", "Midrange")
        Assert.Equal("Midrange", GroupNode("Device Families").Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub SaveRewritesTheUnchangedFileByteForByte()
        Dim file As String = OpenFixture()
        ' Deleting the copy first makes sure the bytes compared come from Save, not from the
        ' untouched copy.
        IO.File.Delete(file)
        MainForm.mnuSave.PerformClick()
        Assert.Equal(IO.File.ReadAllBytes(Fixture), IO.File.ReadAllBytes(file))
    End Sub

    <Fact>
    Public Sub RecentFilesKeepsFourNewestFirstAndOpensOne()
        Dim first As String = CopyFixture("first.dat")
        Dim second As String = CopyFixture("second.dat")
        MainForm.InsertRecentFile(first)
        MainForm.InsertRecentFile(second)
        ' The upper-cased path replaces the entry for first instead of taking a third slot, and
        ' the new casing is what is shown.
        MainForm.InsertRecentFile(first.ToUpperInvariant())
        Assert.Equal({"&1. " & first.ToUpperInvariant(), "&2. " & second, "&3. ", "&4. "},
                     {MainForm.mnuRecent1.Text, MainForm.mnuRecent2.Text, MainForm.mnuRecent3.Text, MainForm.mnuRecent4.Text})
        ' Empty slots show only their number and are disabled.
        Assert.False(MainForm.mnuRecent3.Enabled)

        ' Opening from slot 2 moves that file to slot 1.
        MainForm.mnuRecent2.PerformClick()
        Assert.EndsWith(" - " & second, MainForm.Text)
        Assert.Equal("&1. " & second, MainForm.mnuRecent1.Text)
        For Each name As String In {"a.dat", "b.dat", "c.dat", "d.dat"}
            MainForm.InsertRecentFile(name)
        Next
        ' After four more inserts, d.dat is in slot 1 and a.dat in slot 4; the older paths are
        ' dropped.
        Assert.Equal("&4. a.dat", MainForm.mnuRecent4.Text)
    End Sub

    <Fact>
    Public Sub DuplicateAddsIndependentCopiesThatAreSaved()
        Dim file As String = OpenFixture()
        For Each group As String In {"Device Families", "Parts List", "Scripts"}
            ' Index 0 of each group is duplicated; for families and scripts the copy lands right
            ' after the original.
            SelectNode(group, 0)
            MainForm.cmsDuplicateRecord.PerformClick()
        Next
        Assert.Equal({"Midrange/Standard", "Midrange/Standard", "Baseline"}, Names("Device Families"))
        Assert.Equal({"PIC12F508", "PIC12F508", "PIC16F628A", "PIC16F84A"}, Names("Parts List"))
        Assert.Equal({"Mr_ProgEntry", "Mr_ProgEntry", "Bl_ChipErase"}, Names("Scripts"))
        ' Each duplicate raises its count in the header: families 2 to 3, parts 3 to 4, scripts 2
        ' to 3.
        Assert.Equal({3UI, 4UI, 3UI}, {Header.NumberFamilies, Header.NumberParts, Header.NumberScripts})

        Dim copy As DataFileAccess.DevicePartParams = SelectNode("Parts List", 1).LinkObj
        copy.PartName = "PIC12F509"
        ' Renaming the copy leaves the original's name alone, so a duplicate does not share its
        ' record with the original.
        Assert.Equal("PIC12F508", CType(GroupNode("Parts List").Nodes(0), LeafInfoNode).LinkObj.PartName)

        MainForm.mnuSave.PerformClick()
        Dim saved As New DataFileAccess
        saved.ReadDeviceFile(file)
        ' The file keeps the parts in their stored order with the copy appended last, and the
        ' rename made without a grid event is still saved.
        Assert.Equal({"PIC16F628A", "PIC12F508", "PIC16F84A", "PIC12F509"}, saved.PartsList.Select(Function(p) p.PartName))
        Assert.Equal(3, saved.Scripts.Count)

        ' A part is still duplicated once every family is removed.
        RemoveAll("Device Families")
        SelectNode("Parts List", 0)
        MainForm.cmsDuplicateRecord.PerformClick()
        ' No families and 5 parts: duplicating a part does not depend on any family.
        Assert.Equal({0UI, 5UI}, {Header.NumberFamilies, Header.NumberParts})
    End Sub

    <Fact>
    Public Sub RemoveTakesTheRecordOutOfTreeListAndSavedFile()
        Dim file As String = OpenFixture()
        RemoveAll("Device Families")
        SelectNode("Parts List", 0)
        MainForm.cmsRemoveRecord.PerformClick()
        ' Index 1 of the scripts is Bl_ChipErase.
        SelectNode("Scripts", 1)
        MainForm.cmsRemoveRecord.PerformClick()
        Assert.Empty(Names("Device Families"))
        Assert.Equal({"PIC16F628A", "PIC16F84A"}, Names("Parts List"))
        Assert.Equal({"Mr_ProgEntry"}, Names("Scripts"))
        ' Each removal lowers its count in the header.
        Assert.Equal({0UI, 2UI, 1UI}, {Header.NumberFamilies, Header.NumberParts, Header.NumberScripts})

        MainForm.mnuSave.PerformClick()
        Dim saved As New DataFileAccess
        ' Reading the fixture first and then the edited file into the same object shows that a
        ' second read replaces the lists rather than adding to them, since the fixture's families
        ' do not survive.
        saved.ReadDeviceFile(Fixture)
        saved.ReadDeviceFile(file)
        Assert.Empty(saved.Families)
        Assert.Equal({"PIC16F628A", "PIC16F84A"}, saved.PartsList.Select(Function(p) p.PartName))
        Assert.Equal("Mr_ProgEntry", saved.Scripts.Single().ScriptName)
    End Sub

    <Fact>
    Public Sub XmlExportReadsBackToTheSameDeviceFile()
        Dim file As String = CopyFixture()
        Dim loaded As New DataFileAccess
        loaded.ReadDeviceFile(file)
        Dim serializer As New XmlSerializer(loaded.GetType)
        Dim xml As New StringWriter
        serializer.Serialize(xml, loaded)
        Dim imported As DataFileAccess = serializer.Deserialize(New StringReader(xml.ToString))
        ' FileName travels through the XML, so the copy is written beside the source file with
        ' ".copy" added.
        imported.WriteDeviceFile(imported.FileName & ".copy")
        Assert.Equal(IO.File.ReadAllBytes(file), IO.File.ReadAllBytes(file & ".copy"))
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        MainForm.mnuExit.PerformClick()
        ' Exit leaves the form disposed, not just hidden.
        Assert.True(MainForm.IsDisposed)
    End Sub
End Class
